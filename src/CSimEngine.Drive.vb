' Simulates one dribble-drive by the ball handler. It reads and rewrites the shared court state in
' mWorking and the possession flags in mPossession. It first resolves a stolen dribble, then an
' offensive mistake. When neither happens, it moves the dribbler to a new spot, which is the low
' post after a winning drive or a random open spot on the perimeter. Help defenders with high
' enough ratings may slide over, which can lead to an offensive-foul check. The routine then sets
' PlayerDecision, PassTarget and PlayFlag so the caller can carry out a shot, a pass, a turnover,
' a fast break or free throws.
Imports System.Math

Partial Public Class CSimEngine

    ' ******************************************************************************************************
    ' *** THIS SECTION CONTAINS ALL THE VARIABLES AT THE CLASS LEVEL (CSIMENGINE)                        ***
    ' ******************************************************************************************************

    '******************************************************************************************************
    '******************************************************************************************************


    Private Sub Drive()
        Dim intDice As Integer
        ' Becomes True once a random destination spot turns out to be empty. Each relocation loop
        ' runs until then.
        Dim blnSpotFound As Boolean
        ' True only on the low-post path. The final decision uses it so that a post player who
        ' loses the matchup may outlet the ball.
        Dim blnPostPlay As Boolean
        ' Holds the matchup result. It stays empty on the triangle-and-two perimeter path, so that
        ' path always reaches the drive-preference decision instead of the post outlet.
        Dim strMatchup As String = ""
        ' Set when a help defender leaves its own spot. The pass decision then tries to pass to
        ' the offensive player left open at that spot.
        Dim blnScreen As Boolean = False
        ' Index of the spot the help defender left (15, 12, 13, 16, 8 or 9). It is only meaningful
        ' while blnScreen is True.
        Dim intScreener As Integer
        ' Holds the shot percentage derived from the dribbler's drive-shot and drive-kick
        ' preferences.
        Dim intMiscCalc As Integer
        Dim blnDidIFoul As Boolean = False
        Dim blnStealHandle As Boolean

        intDice = ModGlobals.RandomRange(1, 100)
        ' A stolen dribble is checked first. The offensive-mistake check runs only when there was
        ' no steal and no foul is already flagged, so a steal and a mistake cannot both come from
        ' this drive.
        blnStealHandle = CheckForStolenDribble()
        If blnStealHandle = False And mWorking.FoulOnPlay = False Then
            blnDidIFoul = CheckForOffenseMistake()
        End If


        ' Three outcomes are handled: a live play, an offensive mistake with no foul, or a foul
        ' with no mistake. If FoulOnPlay and blnDidIFoul are both True, none of the branches runs
        ' and no PlayFlag is set.
        If mWorking.FoulOnPlay = False And blnDidIFoul = False Then
            ' A steal skips all movement, so after the turnover the fast-break test sees
            ' BallPosition exactly where the ball was stolen.
            If blnStealHandle = False Then

                'Post Defender Logic
                If (mWorking.BallPosition < 12 Or mWorking.BallPosition = 14) Then
                    'Perimeter Situation
                    blnPostPlay = False
                    ' Against DefenseSet 2 the perimeter dribbler moves without a one-on-one
                    ' check, and no defender is moved or reassigned.
                    If mPossession.DefenseSet = 2 Then
                        'Defense in a Triangle and Two Zone, so skip check
                        blnSpotFound = False
                        ' From spot 1 the dribbler can go to either side, so the destination list
                        ' has both elbows and both wide spots.
                        If mWorking.BallPosition = 1 Then
                            ' The dribbler's old spot is cleared before the search so the player
                            ' is never listed at two spots at once.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            While blnSpotFound = False
                                ' Roll 1 to 17: 1-5 goes to spot 15, 6-10 to 12 and 11-15 to 13,
                                ' each with a 5/17 chance. A roll of 16 goes to spot 10 and 17
                                ' goes to spot 11, each with a 1/17 chance. If the rolled spot is
                                ' taken, the loop rolls again, so it ends only once a listed spot
                                ' is empty.
                                intDice = ModGlobals.RandomRange(1, 17)
                                If intDice <= 5 Then
                                    'Top of the key spot
                                    If mWorking.OffenseLocation(15) = 0 Then
                                        mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 15
                                        blnSpotFound = True
                                    End If
                                ElseIf intDice <= 10 Then
                                    'Elbow Left
                                    If mWorking.OffenseLocation(12) = 0 Then
                                        mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 12
                                        blnSpotFound = True
                                    End If
                                ElseIf intDice <= 15 Then
                                    'Elbow Right
                                    If mWorking.OffenseLocation(13) = 0 Then
                                        mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 13
                                        blnSpotFound = True
                                    End If
                                ElseIf intDice = 16 Then
                                    'Wide Left
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        blnSpotFound = True
                                    End If
                                ElseIf intDice = 17 Then
                                    'Wide Right
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        blnSpotFound = True
                                    End If
                                End If
                            End While
                        Else
                            ' Odd spots use the right-side destinations (13, 9, 7, 11) and even
                            ' spots use the left-side ones (12, 8, 6, 10). Spot 15 is shared by
                            ' both. Spot 14 is even, so it takes the left list.
                            If mWorking.BallPosition Mod 2 = 1 Then
                                ' The old spot is cleared first, so a dribbler starting on a
                                ' listed spot can land back on it. For example, from spot 11 a
                                ' roll of 15 finds 11 empty and leaves the dribbler where they
                                ' were.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                While blnSpotFound = False
                                    ' Roll 1 to 15: 1-6 goes to spot 15 and 7-12 to the elbow,
                                    ' each with a 6/15 chance. Rolls 13, 14 and 15 each pick one
                                    ' of the three outer spots, at 1/15 each.
                                    intDice = ModGlobals.RandomRange(1, 15)
                                    If intDice <= 6 Then
                                        'Top of the key spot
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 15
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice <= 12 Then
                                        'Elbow Right
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 13
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 13 Then
                                        'Wing Right
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 9
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 14 Then
                                        'Corner Right
                                        If mWorking.OffenseLocation(7) = 0 Then
                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 7
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 15 Then
                                        'Wide Right
                                        If mWorking.OffenseLocation(11) = 0 Then
                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 11
                                            blnSpotFound = True
                                        End If
                                    End If
                                End While
                            Else
                                ' Mirror of the odd-spot search, using the left-side spots 12, 8,
                                ' 6 and 10 with the same 6/6/1/1/1 weighting out of 15.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                While blnSpotFound = False
                                    intDice = ModGlobals.RandomRange(1, 15)
                                    If intDice <= 6 Then
                                        'Top of the key spot
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 15
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice <= 12 Then
                                        'Elbow Left
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 12
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 13 Then
                                        'Wing Left
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 8
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 14 Then
                                        'Corner Left
                                        If mWorking.OffenseLocation(6) = 0 Then
                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 6
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 15 Then
                                        'Wide Left
                                        If mWorking.OffenseLocation(10) = 0 Then
                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 10
                                            blnSpotFound = True
                                        End If
                                    End If
                                End While
                            End If 'Wing or Corner
                        End If  'Baseline or not
                    Else
                        'Player who has the ball is guarded by someone
                        strMatchup = CheckOneonOnePerim()
                        ' A winning drive needs spot 16 to be empty. If the offense wins but 16 is
                        ' occupied, control falls to the failed-drive branch below, along with a
                        ' defensive win.
                        If strMatchup = "Offense" And mWorking.OffenseLocation(16) = 0 Then
                            'Dribbler is beating their matchup - add them to the low post to represent the drive
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            ' The dribbler takes spot 16, but no defender is moved with them here.
                            ' Only a qualifying help defender below can occupy
                            ' DefenseLocation(16).
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                            mWorking.BallPosition = 16
                            'Help defenders look to recover after the drive
                            If mPossession.PassedOffDrive = False Then
                                ' Helpers are tried in the order 15, 12, 13, and only the first
                                ' one that qualifies moves. A helper qualifies with Rating_Block
                                ' of 60 or more, or Rating_Defender of 70 or more. For example,
                                ' Block 55 with Defender 72 qualifies. The helper's old spot is
                                ' cleared, and intScreener records it for the pass choice.
                                If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                    mWorking.DefenseLocation(15) = 0
                                    blnScreen = True
                                    intScreener = 15
                                ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                    mWorking.DefenseLocation(12) = 0
                                    blnScreen = True
                                    intScreener = 12
                                ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                    mWorking.DefenseLocation(13) = 0
                                    blnScreen = True
                                    intScreener = 13
                                End If
                                ' The offensive-foul check on a winning drive is made only when a
                                ' help defender stepped into the post. Without help, FoulOnPlay
                                ' keeps its value.
                                If blnScreen = True Then
                                    mWorking.FoulOnPlay = CheckForOffFoul()
                                End If
                            End If
                        Else
                            ' On a failed drive the offensive-foul check always runs before the
                            ' dribbler is relocated. A True result still relocates the dribbler,
                            ' but it becomes a turnover at the decision step.
                            mWorking.FoulOnPlay = CheckForOffFoul()
                            blnSpotFound = False
                            If mWorking.BallPosition Mod 2 = 1 Then
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                ' The ball spot is cleared in both the offense and defense arrays,
                                ' so the on-ball defender moves with the dribbler.
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                While blnSpotFound = False
                                    ' Same 6/6/1/1/1 right-side weighting as the triangle-and-two
                                    ' search.
                                    intDice = ModGlobals.RandomRange(1, 15)
                                    If intDice <= 6 Then
                                        'Top of the key spot
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            ' The defender written to the new spot is the
                                            ' dribbler's assigned DefendedBy, which keeps the
                                            ' matchup attached to the ball handler after the move.
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice <= 12 Then
                                        'Elbow Right
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(13) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 13
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 13 Then
                                        'Wing Right
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 9
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 14 Then
                                        'Corner Right
                                        If mWorking.OffenseLocation(7) = 0 Then
                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 7
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 15 Then
                                        'Wide Right
                                        If mWorking.OffenseLocation(11) = 0 Then
                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 11
                                            blnSpotFound = True
                                        End If
                                    End If
                                End While
                            Else
                                ' Left-side version of the relocation, with the dribbler's
                                ' DefendedBy following them to the new spot.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                While blnSpotFound = False
                                    intDice = ModGlobals.RandomRange(1, 15)
                                    If intDice <= 6 Then
                                        'Top of the key spot
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice <= 12 Then
                                        'Elbow Left
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(12) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 12
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 13 Then
                                        'Wing Left
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 8
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 14 Then
                                        'Corner Left
                                        If mWorking.OffenseLocation(6) = 0 Then
                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 6
                                            blnSpotFound = True
                                        End If
                                    ElseIf intDice = 15 Then
                                        'Wide Left
                                        If mWorking.OffenseLocation(10) = 0 Then
                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 10
                                            blnSpotFound = True
                                        End If
                                    End If
                                End While
                            End If 'Wing or Corner
                            ' Help after a failed drive is written to DefenseLocation2 at the
                            ' ball's new spot, because DefenseLocation at that spot already holds
                            ' the primary defender. The helper's own DefenseLocation slot is
                            ' cleared.
                            If mPossession.PassedOffDrive = False Then
                                ' Only destinations 16, 15, 12 and 13 have help rules. After a
                                ' relocation to 9, 7, 11, 8, 6 or 10, no helper moves and
                                ' blnScreen stays False.
                                If mWorking.BallPosition = 16 Then 'Post Defender logic
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        blnScreen = True
                                        intScreener = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        blnScreen = True
                                        intScreener = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        blnScreen = True
                                        intScreener = 13
                                    End If
                                ElseIf mWorking.BallPosition = 15 Then
                                    ' At the top of the key, helpers are tried from 16, then 12,
                                    ' then 13, using the same Block 60 / Defender 70 thresholds.
                                    If mWorking.DefenseLocation(16) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(16)
                                        mWorking.DefenseLocation(16) = 0
                                        blnScreen = True
                                        intScreener = 16
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        blnScreen = True
                                        intScreener = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        blnScreen = True
                                        intScreener = 13
                                    End If
                                ElseIf mWorking.BallPosition = 12 Then
                                    ' At the left elbow, help comes from the top of the key (15),
                                    ' the left wing (8) or the opposite elbow (13), in that order.
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        blnScreen = True
                                        intScreener = 15
                                    ElseIf mWorking.DefenseLocation(8) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                                        mWorking.DefenseLocation(8) = 0
                                        blnScreen = True
                                        intScreener = 8
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        blnScreen = True
                                        intScreener = 13
                                    End If
                                ElseIf mWorking.BallPosition = 13 Then
                                    ' At the right elbow, help comes from 15, then the right wing
                                    ' (9), then the left elbow (12).
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        blnScreen = True
                                        intScreener = 15
                                    ElseIf mWorking.DefenseLocation(9) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                                        mWorking.DefenseLocation(9) = 0
                                        blnScreen = True
                                        intScreener = 9
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                        mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        blnScreen = True
                                        intScreener = 12
                                    End If
                                End If 'which paint spot was the defender driven on?
                            End If 'did the ai pass on the drive?
                        End If 'Drive Logic
                    End If 'Defense in a Triangle and Two Logic
                Else
                    'Post Offider Logic
                    'Low Post
                    blnPostPlay = True
                    ' Any ball spot of 12, 13 or 15 and above reaches the post path, where the
                    ' matchup uses the post one-on-one check instead of the perimeter one.
                    strMatchup = CheckOneonOnePost()
                    ' Post movement happens only when the offense wins and spot 16 is free.
                    ' Otherwise the ball stays put, and the matchup result alone drives the
                    ' decision below.
                    If strMatchup = "Offense" And mWorking.OffenseLocation(16) = 0 Then
                        ' Under DefenseSet 2 no defender follows or helps, but the ball still
                        ' moves to spot 16 after this block.
                        If mPossession.DefenseSet = 2 Then
                            'Defense in a Triangle and Two Zone, so skip check
                        Else
                            ' intDefender is not assigned in this routine. When it is zero or
                            ' less, no defender follows the post player and no help is sent.
                            If intDefender > 0 Then
                                intDice = ModGlobals.RandomRange(1, 100)
                                ' The chance that the defender follows is Rating_Defender minus
                                ' 10, out of 100. For example, a rating of 75 follows on rolls
                                ' 1-65. A rating of 10 or less never follows.
                                If intDice <= mInGame(mWorking.Defenders, intDefender).Rating_Defender - 10 Then
                                    ' The beaten defender leaves the ball's spot and takes
                                    ' DefenseLocation(16). Any helper then goes into
                                    ' DefenseLocation2(16), since the primary slot is taken.
                                    mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                    mWorking.DefenseLocation(16) = intDefender
                                    If mPossession.PassedOffDrive = False Then
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            blnScreen = True
                                            intScreener = 15
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            blnScreen = True
                                            intScreener = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            blnScreen = True
                                            intScreener = 13
                                        End If
                                    End If
                                Else
                                    ' If the defender did not follow, DefenseLocation(16) is still
                                    ' free, so a helper takes it directly. A helper standing on
                                    ' the ball's own spot is excluded, because that is the
                                    ' defender who was just beaten.
                                    If mPossession.PassedOffDrive = False Then
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 70) And mWorking.BallPosition <> 15 Then
                                            mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            blnScreen = True
                                            intScreener = 15
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 70) And mWorking.BallPosition <> 12 Then
                                            mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            blnScreen = True
                                            intScreener = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 60 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 70) And mWorking.BallPosition <> 13 Then
                                            mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            blnScreen = True
                                            intScreener = 13
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' This runs on every winning post drive, including DefenseSet 2 and the
                        ' case where intDefender is zero. The post player ends at spot 16 whatever
                        ' the defense did.
                        mWorking.OffenseLocation(mWorking.BallPosition) = 0
                        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                        mWorking.BallPosition = 16
                    End If
                End If

                ' A FoulOnPlay still False here means no offensive foul came from this drive, so a
                ' shot or pass is chosen. A True value turns the drive into a turnover.
                If mWorking.FoulOnPlay = False Then
                    ' The outlet-or-shoot choice applies only to a post player who lost the
                    ' matchup with more than 5 seconds on the shot clock. Everything else goes to
                    ' the drive-preference split.
                    If strMatchup = "Defense" And mWorking.ShotClock > 5 And blnPostPlay = True Then
                        'Outlet to a screener
                        intDice = ModGlobals.RandomRange(1, 100)
                        ' Rating_PrefRA acts as a percentage chance to pass out. For example, 30
                        ' passes on rolls 1-30 and shoots on 31-100.
                        If intDice <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefRA Then
                            mPossession.PassTarget = GetPassOption()
                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"
                        Else
                            'Shot
                            CheckAssistTakeaway(1)
                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"
                        End If
                    Else
                        ' When both drive preferences are zero, the shot share is set to 0 instead
                        ' of dividing by zero. Only the shot-clock rule can then force a shot.
                        If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot > 0 Then
                            ' Shot share = DriveShot / (DriveKick + DriveShot) × 100, truncated by
                            ' Int. For example, DriveShot 1 and DriveKick 2 give 33.33, which
                            ' becomes 33, so rolls 1-33 shoot.
                            intMiscCalc = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot / (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveKick + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDriveShot) * 100)
                        Else
                            intMiscCalc = 0
                        End If
                        intDice = ModGlobals.RandomRange(1, 100)
                        ' A shot clock under 5 forces a shot whatever the roll. At exactly 5 the
                        ' roll alone decides.
                        If intDice <= intMiscCalc Or mWorking.ShotClock < 5 Then
                            'Shot
                            CheckAssistTakeaway(1)
                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"
                        Else
                            'Pass instead of Shooting
                            mPossession.PassedOffDrive = True
                            ' PassedOffDrive is set before the target is chosen, so later drives
                            ' in the same possession skip help-defender movement. If a helper left
                            ' a spot that still holds an offensive player, that player becomes the
                            ' target. Otherwise GetPassOption chooses.
                            If blnScreen = True And mWorking.OffenseLocation(intScreener) > 0 Then
                                mPossession.PassTarget = mWorking.OffenseLocation(intScreener)
                            Else
                                mPossession.PassTarget = GetPassOption()
                            End If
                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"
                        End If
                    End If
                Else
                    ' A foul flagged during the drive comes from the offensive-foul check, so it
                    ' is handled as a turnover with a new possession and a chance to substitute.
                    TurnoverBall()
                    NewPossession()
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            Else
                'Steal Normal
                TurnoverBall()
                NewPossession()
                ' After a steal, any roll of 20 to 100 (81 of 100) gives a fast break, but only
                ' when the ball was lost at spots 1-3, 6 or 7. Every other case resets the ball to
                ' spot 1 for a halfcourt possession.
                intDice = ModGlobals.RandomRange(1, 100)
                If intDice >= 20 And (mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7) Then
                    'Fast Break
                    'This is a fastbreak opportunity...
                    mPossession.PlayFlag = "FastBreak"
                Else
                    'Halfcourt Basketball
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            End If
        ElseIf mWorking.FoulOnPlay = False And blnDidIFoul = True Then
            'Offense Error
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            ' The ball goes out of play: IsInbounds is False and BallPosition is 0, so the new
            ' possession begins with an inbound.
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
        ElseIf mWorking.FoulOnPlay = True And blnDidIFoul = False Then
            ' IsDeadball is set before CheckForSubs is called for this foul.
            mWorking.IsDeadball = True
            'Foul Situation
            CheckForSubs()
            ' Defenders 0 is paired with TeamFoulsHome and 1 with TeamFoulsAway. At 5 or more team
            ' fouls the offense shoots two free throws, and below that the possession continues.
            ' Any other Defenders value leaves PlayFlag unchanged.
            If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 5 Then
                'Shooting Foul
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 5 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If
            If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 5 Then
                'Shooting Foul
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2
                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 5 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If
        End If
    End Sub
End Class
