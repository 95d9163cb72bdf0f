' Places the five players of the team in possession on sixteen numbered court slots for the next
' sequence, then places defenders against them. The routine first snapshots and clears mWorking's
' location arrays. A branch chosen by mPossession.OffenseSet and PlayStage then fills
' OffenseLocation from weighted location ratings, from where each player stood on the previous
' sequence, or from fixed layouts. A catch-all gives every unplaced player a free slot,
' BallPosition is recomputed, and DefenseLocation is filled from DefendedBy or from a zone
' template. Above stage 1 it expects BallPosition and the slot arrays to still describe the
' previous sequence.
Option Strict Off
Option Explicit On

Partial Public Class CSimEngine
	
    ''' <summary>
    ''' Each slot array is indexed 1 to 16 and holds the roster index (1 to 5) of the player
    ''' standing there, with 0 meaning empty. Player numbers such as x are those roster indexes into
    ''' mInGame(mWorking.Possession, x), and mWorking.PlayerWithBall must be one of them. Side
    ''' effects go beyond the slot arrays: mPossession.OffenseSet can be reset to 1, DefendedBy
    ''' values can be swapped, and BallPosition is rewritten. Many placement loops keep drawing
    ''' until they find an empty candidate slot.
    ''' </summary>
    Private Sub SetPlaces()
        '------------------------------------------------------------------------------
        'This sub basically sets the positions of all the players on the floor
        'based on the strength of their 'location' ratings
        '------------------------------------------------------------------------------
        Dim x As Integer
        ' Inner index for sweeping all 16 OrigOffense entries when a moved player's old entries
        ' are erased.
        Dim z As Integer
        ' Shared exit flag for every placement loop, set once the current player has a slot. The
        ' catch-all and the defender check at the end reuse it as a "found in the array" flag.
        Dim ReturnToPost As Boolean
        ' TestNumber is a candidate slot, or, in the fixed-order searches, a step number mapped to
        ' a slot. LoopCount counts redraws so that long searches can widen their range.
        ' PostTeammate is the player a cut's second stage pulls to a post slot.
        Dim LoopCount, TestNumber, PostTeammate As Integer
        ' Scan index over OrigOffense, used to find the slot a player held on the previous
        ' sequence.
        Dim LastTestNum As Integer
        ' Second 1–100 roll that decides whether a post player shifts to an alternative post slot.
        Dim UseAlt As Integer
        ' RandomNum is each player's 1–100 roll against their cumulative location shares. CntLoc
        ' is used both as a player index and as a slot index.
        Dim RandomNum, CntLoc As Integer
        ' Indexed 1 to 16 like the slot arrays; element 0 is not used.
        Dim OrigDefense(16) As Integer
        ' Copy of the previous sequence's OffenseLocation, taken only when PlayStage is 2 or more.
        ' Entries are zeroed as players move, so an old entry neither reserves a slot nor matches
        ' a player twice.
        Dim OrigOffense(16) As Integer
        ' Per-set multipliers for the four location ratings. Because the scaled ratings are
        ' normalised to percentages, only the multipliers' ratios to one another shift the shares.
        Dim TempModPaint As Double
        Dim TempModMidR As Double
        Dim TempModCorner As Double
        Dim TempModATB As Double
        ' Sum of one player's four scaled ratings, used as the denominator when turning them into
        ' percentage shares.
        Dim TotalAdjRate As Integer
        ' Holds the previous occupant of a post teammate's destination slot while that occupant
        ' inherits the teammate's old OrigOffense slot.
        Dim TempOldBH As Integer
        ' DefendedBy value of the ball handler, saved so it can be handed to a teammate in a swap.
        Dim DoubleDefensePlayer As Integer
		
        ' Percentage shares of the four location groups, indexed by roster position 1 to 5. After
        ' the normalising loop, each player's four shares sum to exactly 100.
        Dim TempPaintRate(5) As Integer
        Dim TempMidrangeRate(5) As Integer
        Dim TempCornerRate(5) As Integer
        Dim TempATBrate(5) As Integer
		
		
        'Establish original lineup
        For x = 1 To 16
            ' Snapshot of each defensive slot as it stood on entry, taken before anything below
            ' clears it.
            OrigDefense(x) = mWorking.DefenseLocation(x)
            'If in some kind of risk situation during End of Quarter
            'Then will use locations from previous play, not current play
            'since it is likely no legal Offensive Set can be run for current play
            'If Play Stage <> 1 then is assumed that locations will follow prior play
            If (mPossession.OffenseSet > 6 And mPossession.OffenseSet <= 9) And mPossession.PlayStage = 2 Then
                mWorking.OffenseLocation(x) = mWorking.OffenseLocation(x)
                mWorking.DefenseLocation(x) = mWorking.DefenseLocation(x)
                mWorking.DefenseLocation2(x) = mWorking.DefenseLocation2(x)
            Else
                ' From stage 2 on, the old layout is copied before clearing, because the
                ' later-stage branches choose each player's new slot from the old one.
                If mPossession.PlayStage >= 2 Then
                    OrigOffense(x) = mWorking.OffenseLocation(x)
                    'clear locations for new formation
                    mWorking.OffenseLocation(x) = 0
                    ' Both defensive arrays are emptied as well; they are refilled at the end from
                    ' the new offensive layout.
                    mWorking.DefenseLocation(x) = 0
                    mWorking.DefenseLocation2(x) = 0
                Else
                    'clear locations for new formation
                    mWorking.OffenseLocation(x) = 0
                    mWorking.DefenseLocation(x) = 0
                    mWorking.DefenseLocation2(x) = 0
                End If
            End If
        Next x
		
        With mPossession
            ' Sets 1 to 6, the cut set -22, and any other value of 6 or below are placed from
            ' location ratings or from prior slots. Sets 7, 8 and 9 use the fixed layouts further
            ' down.
            If .OffenseSet <= 6 Then 'running an Offensive Set
				
                ' For a cut at stage 2, if none of slots 1, 2 or 3 held the ball handler on the
                ' previous sequence, the set drops to 1. The change is written to mPossession, so
                ' it lasts beyond this call. Example: OrigOffense(1..3) = 2, 0, 3 with
                ' PlayerWithBall 4 gives OffenseSet 1.
                If .OffenseSet = -22 And .PlayStage = 2 Then
                    'must check locations on court
                    'if ball handler and cutter from last sequence are used up
                    'then will disregard strict set and allow basic floor formation
                    If OrigOffense(1) <> mWorking.PlayerWithBall And OrigOffense(2) <> mWorking.PlayerWithBall And OrigOffense(3) <> mWorking.PlayerWithBall Then
                        'original cutter and ballhander aren't there... reset OffSet to basic floor
                        .OffenseSet = 1
                    End If
                    'Addendum to flag when PassPlayer2 sim process selects PassPlayer2 from last cutter
                    'This check will need to happen before the next sequence starts
                    'It will check to see if this happens and change the OffenseSet to basic floor if necessary
                ElseIf .OffenseSet = -22 And .PlayStage = 4 Then
                    ' A cut that reaches stage 4 is always reset to set 1 before any placement, so
                    ' it takes the ordinary later-stage path.
                    .OffenseSet = 1
                End If
				
                ' Scaling all four ratings by the same factor cancels out in the normalisation
                ' below. The cut set's shares therefore differ from unscaled ones only through
                ' truncation.
                If .OffenseSet = -22 Then 'CUT IS CURRENTLY ADDED INTO PLAYERLOCATION LATER
                    TempModPaint = 0.85
                    TempModMidR = 0.85
                    TempModCorner = 0.85
                    TempModATB = 0.85
                Else 'OffenseSet is 1-6... OR (Part of the code reset it to a basic floor
                    '1 ATB Offense
                    If .OffenseSet = 1 Then
                        ' Multipliers of 1 leave the raw location ratings as the only input to the
                        ' shares.
                        TempModPaint = 1
                        TempModMidR = 1
                        TempModCorner = 1
                        TempModATB = 1
                        '2 Pick & Roll Stage
                    ElseIf .OffenseSet = 2 Then
                        ' Halving paint moves share to the other groups. Example: paint 40,
                        ' midrange 30, corner 10 and ATB 20 become 20, 30, 10 and 20, a total of
                        ' 80. That gives paint 25, corner 12, ATB 25 and midrange 100−25−25−12 =
                        ' 38.
                        TempModPaint = 0.5
                        TempModMidR = 1
                        TempModCorner = 1
                        TempModATB = 1
                        '3 Quick Out of Corner
                    ElseIf .OffenseSet = 3 Then
                        ' Corner is scaled up while paint and midrange are scaled down, so corner
                        ' gains share at their expense.
                        TempModPaint = 0.75
                        TempModMidR = 0.9
                        TempModCorner = 1.1
                        TempModATB = 1
                        '4 Quick ATB out of PaintReceiver (not sure)
                    ElseIf .OffenseSet = 4 Then
                        ' Paint is scaled up while the other three groups are scaled down.
                        TempModPaint = 1.1
                        TempModMidR = 0.9
                        TempModCorner = 0.75
                        TempModATB = 0.9
                        '5 1on4 Attack
                    ElseIf .OffenseSet = 5 Then
                        ' Uses the same unmodified ratings as set 1.
                        TempModPaint = 1
                        TempModMidR = 1
                        TempModCorner = 1
                        TempModATB = 1
                        '6 Corner Shuffle
                    ElseIf .OffenseSet = 6 Then
                        ' Paint is halved and midrange cut by a quarter, which pushes share toward
                        ' corner and ATB.
                        TempModPaint = 0.5
                        TempModMidR = 0.75
                        TempModCorner = 1
                        TempModATB = 1
                    Else
                        ' Any other set of 6 or below, including negative values other than -22,
                        ' falls back to unmodified ratings.
                        TempModPaint = 1
                        TempModMidR = 1
                        TempModCorner = 1
                        TempModATB = 1
                    End If
                End If
				
                ' Builds the four shares for each of the five players, including the ball handler,
                ' whose shares go unused in stage 1.
                CntLoc = 1
                Do Until CntLoc > 5
                    ' Int truncates each scaled rating. It returns a Double that is narrowed to
                    ' Integer implicitly, which Option Strict Off allows.
                    TempPaintRate(CntLoc) = Int(mInGame(mWorking.Possession, CntLoc).Rating_LocPaint * TempModPaint)
                    TempMidrangeRate(CntLoc) = Int(mInGame(mWorking.Possession, CntLoc).Rating_LocMidrange * TempModMidR)
                    TempCornerRate(CntLoc) = Int(mInGame(mWorking.Possession, CntLoc).Rating_LocCorner * TempModCorner)
                    TempATBrate(CntLoc) = Int(mInGame(mWorking.Possession, CntLoc).Rating_LocATB * TempModATB)
					
                    TotalAdjRate = TempPaintRate(CntLoc) + TempMidrangeRate(CntLoc) + TempCornerRate(CntLoc) + TempATBrate(CntLoc)
                    ' Paint, corner and ATB become truncated percentages of the total, and
                    ' midrange takes whatever remains. The four shares therefore always total 100,
                    ' so one 1–100 roll can be split into four bands. Example: 25 + 12 + 25 = 62
                    ' leaves midrange 38.
                    TempPaintRate(CntLoc) = Int(TempPaintRate(CntLoc) / TotalAdjRate * 100)
                    TempCornerRate(CntLoc) = Int(TempCornerRate(CntLoc) / TotalAdjRate * 100)
                    TempATBrate(CntLoc) = Int(TempATBrate(CntLoc) / TotalAdjRate * 100)
                    TempMidrangeRate(CntLoc) = 100 - TempPaintRate(CntLoc) - TempATBrate(CntLoc) - TempCornerRate(CntLoc)
                    CntLoc = CntLoc + 1
                Loop
				
                ' Stage 1 builds a fresh formation. The ball handler goes to slot 1 first, and
                ' each of the other four players rolls once against their cumulative shares to
                ' pick a slot group.
                If .PlayStage = 1 Then
                    '------------------------------------------------------------------------------
                    'This routine sets all player positions
                    '------------------------------------------------------------------------------
					
                    'set ball handler on perimeter
                    mWorking.OffenseLocation(1) = mWorking.PlayerWithBall
					
                    'set all others on floor in proper locations
                    For x = 1 To 5
                        If x <> mWorking.PlayerWithBall Then
                            ' Bands are cumulative. A roll at or below the paint share means post,
                            ' up to paint+midrange means midrange, up to paint+midrange+corner
                            ' means corner, and anything higher means ATB. Example with shares
                            ' 25/38/12/25: a roll of 30 gives midrange, 70 gives corner, and 80
                            ' gives ATB.
                            RandomNum = ModGlobals.RandomRange(1, 100)
                            ReturnToPost = False
                            ' Post group: slots are tried in the fixed order 12, 13, 15, 8, 9, and
                            ' the first empty one is taken. At most four players compete for these
                            ' five slots, so one is free by the fifth step.
                            If RandomNum <= TempPaintRate(x) Then
                                'Put player in post
                                TestNumber = 0
                                Do Until ReturnToPost
                                    'Roll Die and check for return to post
                                    '---------------------------------------
                                    '1 = High-Post Right
                                    '2 = High-Post Left
                                    '3 = Low-Post Right
                                    '4 = Low-Post Left
                                    '5 = Post-Rebounder
                                    TestNumber = TestNumber + 1
                                    ' TestNumber counts steps in the fixed order here; it is not
                                    ' itself a slot number.
                                    If TestNumber = 1 Then
                                        'High-Post Right
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 2 Then
                                        'High-Post Left
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 3 Then
                                        'Low-Post Right
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 4 Then
                                        'Low-Post Left
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 5 Then
                                        'Post Rebounder
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = x
                                            ReturnToPost = True
                                        End If
                                    End If
                                Loop
                            ElseIf RandomNum <= (TempPaintRate(x) + TempMidrangeRate(x)) Then
                                'Put in midrange of post
                                Do Until ReturnToPost
                                    'Roll Die and check for return to post
                                    '---------------------------------------
                                    TestNumber = ModGlobals.RandomRange(6, 12)
                                    ' Midrange group: a draw of 6 to 12, with 12 remapped to 14,
                                    ' gives candidate slots 6–11 and 14. The loop redraws until an
                                    ' empty slot comes up.
                                    If TestNumber = 12 Then
                                        TestNumber = 14
                                    End If
                                    'Checks for clear path set.... change low post to mid range if so
                                    If mPossession.OffenseSet = -22 And (TestNumber = 6 Or TestNumber = 7 Or TestNumber = 14) Then
                                        ' In the cut set, candidate 6 becomes 8 and 7 becomes 9.
                                        ' Candidate 14 becomes 8 on a second roll of 50 or less
                                        ' and 9 otherwise, so cut-set midrange players land only
                                        ' in slots 8 to 11.
                                        If TestNumber = 6 Then 'High Post Left
                                            TestNumber = 8
                                        ElseIf TestNumber = 7 Then 'High Post Right
                                            TestNumber = 9
                                        ElseIf TestNumber = 14 Then 'Corner Right
                                            If ModGlobals.RandomRange(1, 100) <= 50 Then
                                                TestNumber = 8
                                            Else
                                                TestNumber = 9
                                            End If
                                        End If
                                    End If
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            ElseIf RandomNum <= (TempPaintRate(x) + TempMidrangeRate(x) + TempCornerRate(x)) Then
                                'Put in corner...
                                TestNumber = 0
                                ' Corner group: slots are tried in the fixed order 4, 5, 2, 3, 1.
                                ' In stage 1 slot 1 already holds the ball handler, so slots 4, 5,
                                ' 2 and 3 serve at most four players and one of them is always
                                ' free.
                                Do Until ReturnToPost
                                    'Roll Die and check for return to post
                                    '---------------------------------------
                                    'check for right corner first
                                    '1 = Corner Right
                                    '2 = Corner-Wing Right
                                    '3 = Corner-Wing Left
                                    '4 = Corner-Left
                                    '5 = ATB
                                    TestNumber = TestNumber + 1
                                    ' Each step checks just one slot; a taken slot moves the
                                    ' search to the next step on the following pass.
                                    If TestNumber = 1 Then
                                        'Corner Right
                                        If mWorking.OffenseLocation(4) = 0 Then
                                            mWorking.OffenseLocation(4) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 2 Then
                                        'Corner-Wing Right
                                        If mWorking.OffenseLocation(5) = 0 Then
                                            mWorking.OffenseLocation(5) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 3 Then
                                        'Corner-Wing Left
                                        If mWorking.OffenseLocation(2) = 0 Then
                                            mWorking.OffenseLocation(2) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 4 Then
                                        'Corner Left
                                        If mWorking.OffenseLocation(3) = 0 Then
                                            mWorking.OffenseLocation(3) = x
                                            ReturnToPost = True
                                        End If
                                    ElseIf TestNumber = 5 Then
                                        'ATB Right
                                        If mWorking.OffenseLocation(1) = 0 Then
                                            mWorking.OffenseLocation(1) = x
                                            ReturnToPost = True
                                        End If
                                    End If
                                Loop
                            Else 'RandomNum > (TempPaintRate(x) + TempMidrangeRate(x) + TempCornerRate(x))
                                'Put on ATB or in corner
                                TestNumber = 0
                                ' ATB group: LoopCount counts redraws so that the corner fallback
                                ' can widen after nine passes.
                                LoopCount = 0
                                Do Until ReturnToPost
                                    'Roll Die and check for return to post
                                    '---------------------------------------
                                    LoopCount = LoopCount + 1
                                    ' The roll maps 1–25 to slot 1, 26–60 to slot 2, 61–95 to slot
                                    ' 3, and 96–100 to the corner slots. In stage 1 slot 1 holds
                                    ' the ball handler, so a roll of 25 or less is simply redrawn.
                                    TestNumber = ModGlobals.RandomRange(1, 100)
                                    If TestNumber <= 25 Then
                                        TestNumber = 1
                                    ElseIf TestNumber <= 60 Then
                                        TestNumber = 2
                                    ElseIf TestNumber <= 95 Then
                                        TestNumber = 3
                                    Else
                                        'Corners
                                        If LoopCount < 10 Then
                                            'Corner Right,Corner-Wing Right
                                            TestNumber = ModGlobals.RandomRange(4, 5)
                                        Else
                                            ' From the tenth pass on, a corner roll can land
                                            ' anywhere in slots 4 to 11, which widens the choice
                                            ' once 4 and 5 are both taken.
                                            TestNumber = ModGlobals.RandomRange(4, 11)
                                        End If
                                    End If
									
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            End If
                        End If
                    Next x
                Else    'PlayStage > 1
                    'Set Location
                    '------------------------------------------------------------------------------
                    'if cut occurred on previous sequence... keep player in passing location
                    If .OffenseSet = -22 Then
                        ' After stage 1, a cut keeps the ball handler on the slot BallPosition
                        ' recorded for the previous sequence. Every OrigOffense entry for the
                        ' handler is erased so no teammate is matched to it. At stages other than
                        ' 2 and 3, only the handler is placed here.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        For x = 1 To 16
                            If OrigOffense(x) = mWorking.PlayerWithBall Then OrigOffense(x) = 0
                        Next x
					
                        ' Stage 2 of a cut pulls one of players 4 and 5 to a post slot beside the
                        ' ball. If either of them holds the ball, the other is chosen. Otherwise a
                        ' 1–100 roll of 70 or less picks 5, and a higher roll picks 4.
                        If .PlayStage = 2 Then
                            If mWorking.PlayerWithBall = 4 Then
                                PostTeammate = 5
                            ElseIf mWorking.PlayerWithBall = 5 Then
                                PostTeammate = 4
                            Else
                                If ModGlobals.RandomRange(1, 100) <= 70 Then
                                    PostTeammate = 5
                                Else
                                    PostTeammate = 4
                                End If
                            End If
                            ' The destination follows the ball: BallPosition 1 sends the teammate
                            ' to slot 14, 2 to slot 6, and 3 to slot 7. For any other BallPosition
                            ' nobody is moved here, and the catch-all places the teammate.
                            If mWorking.BallPosition = 1 Then
                                mWorking.OffenseLocation(14) = PostTeammate
                                ' OrigOffense is rewritten as a swap. The player who held the
                                ' destination slot inherits the teammate's old slot, and the
                                ' destination entry is cleared. Example: teammate 5 was in slot 9
                                ' and player 3 in slot 14, so OrigOffense(9) becomes 3 and
                                ' OrigOffense(14) becomes 0.
                                For x = 1 To 16
                                    If OrigOffense(x) = PostTeammate Then
                                        If OrigOffense(14) > 0 Then
                                            TempOldBH = OrigOffense(14)
                                            OrigOffense(x) = TempOldBH
                                            OrigOffense(14) = 0
                                        Else
                                            OrigOffense(x) = 0
                                        End If
                                    End If
                                Next x
                                'ball handler in corner
                            ElseIf mWorking.BallPosition = 2 Then
                                ' Same swap as above, with slot 6 as the destination.
                                mWorking.OffenseLocation(6) = PostTeammate
                                For x = 1 To 16
                                    If OrigOffense(x) = PostTeammate Then
                                        If OrigOffense(6) > 0 Then
                                            TempOldBH = OrigOffense(6)
                                            OrigOffense(x) = TempOldBH
                                            OrigOffense(6) = 0
                                        Else
                                            OrigOffense(x) = 0
                                        End If
                                    End If
                                Next x
                                'ball handler on R
                            ElseIf mWorking.BallPosition = 3 Then
                                ' Same swap again, with slot 7 as the destination.
                                mWorking.OffenseLocation(7) = PostTeammate
                                For x = 1 To 16
                                    If OrigOffense(x) = PostTeammate Then
                                        If OrigOffense(7) > 0 Then
                                            TempOldBH = OrigOffense(7)
                                            OrigOffense(x) = TempOldBH
                                            OrigOffense(7) = 0
                                        Else
                                            OrigOffense(x) = 0
                                        End If
                                    End If
                                Next x
                                'ball handler on L
                            End If
				
                            'inbounds... must move ball handler to approrpiate ATB location, etc
                            For x = 1 To 5
                                ' The remaining three players mostly keep their previous slot,
                                ' found as the first OrigOffense entry naming them. A player with
                                ' no such entry is left for the catch-all.
                                If x <> mWorking.PlayerWithBall And x <> PostTeammate Then
                                    ' Setting CntLoc to 16 inside the loop makes Next step past
                                    ' the bound, so only the first matching entry is used.
                                    For CntLoc = 1 To 16
                                        If OrigOffense(CntLoc) = x Then 'determines new PositionLocation based on old position
                                            If mWorking.BallPosition = 1 Then 'ball handler on elbows
                                                ' With the ball in slot 1, a player from slot 10
                                                ' moves to slot 8 when nobody was recorded there. A
                                                ' player from slot 11 moves to slot 9 in the same
                                                ' way. Otherwise they stay. After a move their
                                                ' OrigOffense entries are cleared.
                                                If CntLoc = 10 Then
                                                    'high post left is empty
                                                    If OrigOffense(8) = 0 Then
                                                        'post player can move to high post
                                                        'else remains in same location
                                                        mWorking.OffenseLocation(8) = x
                                                        'Now need to clear new location from old offense locations
                                                        For z = 1 To 16
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        CntLoc = 16
                                                    Else
                                                        ' The target slot was recorded as taken, so the
                                                        ' player keeps their previous slot.
                                                        mWorking.OffenseLocation(CntLoc) = x
                                                        CntLoc = 16
                                                    End If
                                                ElseIf CntLoc = 11 Then
                                                    'another switch to highpost
                                                    If OrigOffense(9) = 0 Then
                                                        mWorking.OffenseLocation(9) = x
                                                        For z = 1 To 16
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        CntLoc = 16
                                                    Else
                                                        mWorking.OffenseLocation(CntLoc) = x
                                                        CntLoc = 16
                                                    End If
                                                Else
                                                    mWorking.OffenseLocation(CntLoc) = x
                                                    CntLoc = 16
                                                End If
                                            ElseIf mWorking.BallPosition = 2 Then 'ball handler on right
                                                ' With the ball in slot 2, only slot 10 shifts: to
                                                ' slot 11, when that slot was empty on the previous
                                                ' sequence.
                                                If CntLoc = 10 Then
                                                    If OrigOffense(11) = 0 Then
                                                        mWorking.OffenseLocation(11) = x
                                                        For z = 1 To 16
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        CntLoc = 16
                                                    Else
                                                        mWorking.OffenseLocation(CntLoc) = x
                                                        CntLoc = 16
                                                    End If
                                                Else
                                                    mWorking.OffenseLocation(CntLoc) = x
                                                    CntLoc = 16
                                                End If
                                            ElseIf mWorking.BallPosition = 3 Then 'ball handler on left
                                                ' Mirror case: with the ball in slot 3, slot 11
                                                ' shifts to slot 10 when slot 10 was empty.
                                                If CntLoc = 11 Then
                                                    If OrigOffense(10) = 0 Then
                                                        mWorking.OffenseLocation(10) = x
                                                        For z = 1 To 16
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        CntLoc = 16
                                                    Else
                                                        mWorking.OffenseLocation(CntLoc) = x
                                                        CntLoc = 16
                                                    End If
                                                Else
                                                    mWorking.OffenseLocation(CntLoc) = x
                                                    CntLoc = 16
                                                End If
                                            End If
                                        End If
                                    Next CntLoc
                                End If
                            Next x
                        ' Stage 3 of a cut depends on the defending team. When its M2MStrat is 2
                        ' and DefenseSet is 1, the lowest-numbered teammate from old slot 6, 7 or
                        ' 14 swaps DefendedBy with the ball handler, and the set is reset to 1.
                        ElseIf .PlayStage = 3 Then
                            If mTeam(mWorking.Defenders).M2MStrat = 2 And mPossession.DefenseSet = 1 Then
                                'player override... current ball handler is first to defend next sequence
                                DoubleDefensePlayer = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                ' In this branch only the ball handler gets a slot. The other four
                                ' are placed at random in slots 6 to 15 by the catch-all below.
                                For x = 1 To 5
                                    If x <> mWorking.PlayerWithBall Then
                                        For CntLoc = 1 To 16
                                            If OrigOffense(CntLoc) = x Then
                                                If CntLoc = 6 Or CntLoc = 7 Or CntLoc = 14 Then
                                                    ' Example: ball handler 2 has DefendedBy 1 and
                                                    ' teammate 4, from old slot 6, has DefendedBy 3.
                                                    ' After the swap, 2 has 3 and 4 has 1.
                                                    mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy = mInGame(mWorking.Possession, x).DefendedBy
                                                    mInGame(mWorking.Possession, x).DefendedBy = DoubleDefensePlayer
                                                    CntLoc = 16
                                                    ' Setting x to 5 and CntLoc to 16 ends both loops,
                                                    ' so at most one swap happens.
                                                    x = 5
                                                End If
                                            End If
                                        Next CntLoc
                                    End If
                                Next x
                                ' The reset is written to mPossession, so later sequences see set
                                ' 1 rather than the cut.
                                .OffenseSet = 1
							
                            Else
                                ' Otherwise each non-handler keeps their old slot, except that a
                                ' player in slot 6, 7 or 14 may move into a post slot.
                                For x = 1 To 5
                                    If x <> mWorking.PlayerWithBall Then
                                        For CntLoc = 1 To 16
                                            If OrigOffense(CntLoc) = x Then
                                                If CntLoc = 6 Or CntLoc = 7 Or CntLoc = 14 Then
                                                    ' On a roll of 70 or less, the player tries slot 16,
                                                    ' then slot 15. After that they try slot 12 if they
                                                    ' came from slot 6, or slot 13 if they came from
                                                    ' slot 7. Slots 16 and 15 must be empty in both
                                                    ' layouts, slots 12 and 13 empty in OrigOffense, and
                                                    ' the target must not be the ball's slot. If nothing
                                                    ' is open, or the roll is higher, they stay.
                                                    If ModGlobals.RandomRange(1, 100) <= 70 Then
                                                        If OrigOffense(16) = 0 And mWorking.OffenseLocation(16) = 0 And mWorking.BallPosition <> 16 Then
                                                            mWorking.OffenseLocation(16) = x
										 
                                                            ' Erasing every entry that names the mover frees
                                                            ' their old slot for teammates processed later.
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            CntLoc = 16
                                                        ElseIf OrigOffense(15) = 0 And mWorking.OffenseLocation(15) = 0 And mWorking.BallPosition <> 15 Then
                                                            mWorking.OffenseLocation(15) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            'PostPlayer Not Called, Generic Actions... other combos can change postplayer location
                                                            CntLoc = 16
                                                        ElseIf CntLoc = 6 And OrigOffense(12) = 0 And mWorking.BallPosition <> 12 Then
                                                            mWorking.OffenseLocation(12) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            'PostPlayer Not Called, Generic Actions... other combos can change postplayer location
                                                            CntLoc = 16
                                                        ElseIf CntLoc = 7 And OrigOffense(13) = 0 And mWorking.BallPosition <> 13 Then
                                                            mWorking.OffenseLocation(13) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            'PostPlayer Not Called, Generic Actions... other combos can change postplayer location
                                                            CntLoc = 16
                                                        Else
                                                            ' No post slot was open, so the player stays in slot
                                                            ' 6, 7 or 14.
                                                            mWorking.OffenseLocation(CntLoc) = x
                                                            CntLoc = 16
                                                        End If
                                                    Else
                                                        ' A roll above 70 keeps the player where they were.
                                                        mWorking.OffenseLocation(CntLoc) = x
                                                        CntLoc = 16
                                                    End If
                                                Else
                                                    mWorking.OffenseLocation(CntLoc) = x
                                                    CntLoc = 16
                                                End If
                                            End If
                                        Next CntLoc
                                    ElseIf ModGlobals.RandomRange(1, 100) <= 65 Then
                                        If mWorking.OffenseLocation(1) = mWorking.PlayerWithBall Then
                                            ' The slot must be empty in both layouts. Slot 1 is
                                            ' emptied after the move, and the lookup below then
                                            ' moves BallPosition to the new slot.
                                            If OrigOffense(10) = 0 And mWorking.OffenseLocation(10) = 0 Then
                                                mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                                mWorking.OffenseLocation(1) = 0
                                            ElseIf OrigOffense(11) = 0 And mWorking.OffenseLocation(11) = 0 Then
                                                mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                                mWorking.OffenseLocation(1) = 0
                                            Else
                                                'ball handler stays center
                                            End If
                                        End If
							
                                    Else
                                        If mWorking.OffenseLocation(1) = mWorking.PlayerWithBall Then
                                            If OrigOffense(11) = 0 And mWorking.OffenseLocation(11) = 0 Then
                                                mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                                mWorking.OffenseLocation(1) = 0
                                            ElseIf OrigOffense(10) = 0 And mWorking.OffenseLocation(10) = 0 Then
                                                mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                                mWorking.OffenseLocation(1) = 0
                                            Else
                                                'ball handler stays center
                                            End If
                                        End If
                                    End If
                                Next x
                            End If
                        End If
						
                    Else 'shot attempts
                        'set ball handler location
                        'best to set ball handler first (use location from last play)
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' Every other set after stage 1, including a cut just reset to 1, lands
                        ' here. The ball handler keeps BallPosition, and their OrigOffense entries
                        ' are erased so the old slot is not reserved.
                        For x = 1 To 16
                            If OrigOffense(x) = mWorking.PlayerWithBall Then OrigOffense(x) = 0
                        Next x
                        For x = 1 To 5
                            If x <> mWorking.PlayerWithBall Then
                                ' Each other player rolls 1–100 against their shares. The chosen
                                ' group decides whether they can stay or must find a new slot. A
                                ' player with no OrigOffense entry matches nothing below and is
                                ' left for the catch-all.
                                RandomNum = ModGlobals.RandomRange(1, 100)
                                ReturnToPost = False
								
                                'first check for location based on last play
                                If RandomNum <= TempPaintRate(x) Then
                                    'puts player in post
                                    For LastTestNum = 1 To 16
                                        ' Each group scan acts on the player's first OrigOffense
                                        ' entry, then sets LastTestNum to 16 so the scan stops.
                                        If OrigOffense(LastTestNum) = x Then
                                            ' Post roll: a player already in slot 8 or 9 stays.
                                            If LastTestNum = 8 Or LastTestNum = 9 Then
                                                'already in post, keep same location
                                                mWorking.OffenseLocation(LastTestNum) = x
										 
                                            ElseIf LastTestNum = 12 Or LastTestNum = 13 Or LastTestNum = 15 Then
                                                'was on mid .. move to post
                                                UseAlt = ModGlobals.RandomRange(1, 100)
                                                ' From slot 12, 13 or 15, the player moves to slot
                                                ' 16 when it is still empty in the new layout and a
                                                ' second roll is within 1.5 times their paint share.
                                                ' Example: a paint share of 40 gives a threshold of
                                                ' 60. Otherwise they stay.
                                                If UseAlt <= Int(TempPaintRate(x) * 1.5) And mWorking.OffenseLocation(16) = 0 Then
                                                    mWorking.OffenseLocation(16) = x
                                                Else
                                                    'could not get to low post, keep existing location
                                                    mWorking.OffenseLocation(LastTestNum) = x
                                                End If
                                            ElseIf LastTestNum = 16 Then
                                                'PostPlayer... could move depending on other formation (currently none do)
                                                UseAlt = ModGlobals.RandomRange(1, 100)
                                                ' From slot 16, a second roll of 50 or less tries
                                                ' slot 12, and a higher roll tries slot 13. Each
                                                ' target must be empty in both layouts, or the
                                                ' player stays in 16.
                                                If UseAlt <= 50 And mWorking.OffenseLocation(12) = 0 And OrigOffense(12) = 0 Then
                                                    mWorking.OffenseLocation(12) = x
                                                ElseIf UseAlt > 50 And mWorking.OffenseLocation(13) = 0 And OrigOffense(13) = 0 Then
                                                    mWorking.OffenseLocation(13) = x
                                                Else
                                                    mWorking.OffenseLocation(LastTestNum) = x
                                                End If
                                            Else 'otherwise random
                                                ' From any other slot, slots 12, 13, 15, 8 and 9 are
                                                ' tried in that order. Each must be empty in both
                                                ' the new layout and OrigOffense. Checking
                                                ' OrigOffense keeps a slot reserved for a later
                                                ' teammate who may stay in it.
                                                LoopCount = 0
                                                Do Until ReturnToPost
                                                    LoopCount = LoopCount + 1
                                                    If LoopCount = 1 Then
                                                        'High-Post left
                                                        If mWorking.OffenseLocation(12) = 0 And OrigOffense(12) = 0 Then
                                                            mWorking.OffenseLocation(12) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            ReturnToPost = True
                                                        End If
                                                    ElseIf LoopCount = 2 Then
                                                        'High-Post right
                                                        If mWorking.OffenseLocation(13) = 0 And OrigOffense(13) = 0 Then
                                                            mWorking.OffenseLocation(13) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            ReturnToPost = True
                                                        End If
                                                    ElseIf LoopCount = 3 Then
                                                        'low-post right
                                                        If mWorking.OffenseLocation(15) = 0 And OrigOffense(15) = 0 Then
                                                            mWorking.OffenseLocation(15) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            ReturnToPost = True
                                                        End If
                                                    ElseIf LoopCount = 4 Then
                                                        'low-post left
                                                        If mWorking.OffenseLocation(8) = 0 And OrigOffense(8) = 0 Then
                                                            mWorking.OffenseLocation(8) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            ReturnToPost = True
                                                        End If
                                                    ElseIf LoopCount = 5 Then
                                                        'post player
                                                        If mWorking.OffenseLocation(9) = 0 And OrigOffense(9) = 0 Then
                                                            mWorking.OffenseLocation(9) = x
                                                            For z = 1 To 16
                                                                If OrigOffense(z) = x Then
                                                                    OrigOffense(z) = 0
                                                                End If
                                                            Next z
                                                            ReturnToPost = True
                                                        End If
                                                    End If
                                                Loop
                                            End If
                                            ' Ends the scan after the first entry found for this
                                            ' player.
                                            LastTestNum = 16
                                        End If
                                    Next LastTestNum
								
                                ElseIf RandomNum <= (TempPaintRate(x) + TempMidrangeRate(x)) Then
                                    'person on midrange
                                    For LastTestNum = 1 To 16
                                        If OrigOffense(LastTestNum) = x Then
                                            ' Midrange roll: a player already in slots 6–11 or 14
                                            ' stays. And binds tighter than Or in Visual Basic, so
                                            ' the test reads (6 to 11) or 14.
                                            If LastTestNum >= 6 And LastTestNum <= 11 Or LastTestNum = 14 Then
                                                'keep same location
                                                mWorking.OffenseLocation(LastTestNum) = x
                                            Else 'random locations
                                                Do Until ReturnToPost
                                                    ' Otherwise slots 6–11 and 14 are drawn, with 12
                                                    ' remapped to 14, until one is empty in both
                                                    ' layouts.
                                                    TestNumber = ModGlobals.RandomRange(6, 12)
                                                    If TestNumber = 12 Then
                                                        TestNumber = 14
                                                    End If
												
                                                    If mWorking.OffenseLocation(TestNumber) = 0 And OrigOffense(TestNumber) = 0 Then
                                                        mWorking.OffenseLocation(TestNumber) = x
                                                        For z = 1 To 16
                                                            ' Clearing the mover's old entries frees that slot
                                                            ' for any teammate still to be placed.
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        ReturnToPost = True
                                                    End If
                                                Loop
                                            End If
                                            LastTestNum = 16
                                        End If
                                    Next LastTestNum
								
                                ElseIf RandomNum <= (TempPaintRate(x) + TempMidrangeRate(x) + TempCornerRate(x)) Then
                                    'person in corner
                                    For LastTestNum = 1 To 16
                                        If OrigOffense(LastTestNum) = x Then
                                            ' Corner roll: a player already in slot 4 or 5 stays.
                                            If LastTestNum >= 4 And LastTestNum <= 5 Then
                                                'was in corner, keep in that position
                                                mWorking.OffenseLocation(LastTestNum) = x
                                            Else 'random locations
                                                LoopCount = 0
                                                Do Until ReturnToPost
                                                    LoopCount = LoopCount + 1
												
                                                    ' While slot 4 or 5 is open in both layouts, the
                                                    ' draw is limited to those two. Once both are taken,
                                                    ' the draw covers slots 1–3 for the first nine
                                                    ' passes and slots 6–11 after that.
                                                    If (mWorking.OffenseLocation(4) = 0 And OrigOffense(4) = 0) Or (mWorking.OffenseLocation(5) = 0 And OrigOffense(5) = 0) Then
                                                        TestNumber = ModGlobals.RandomRange(4, 5)
												
                                                    Else
                                                        If LoopCount < 10 Then
                                                            TestNumber = ModGlobals.RandomRange(1, 3)
                                                        Else
                                                            TestNumber = ModGlobals.RandomRange(6, 11)
														
                                                        End If
                                                    End If
												
                                                    If mWorking.OffenseLocation(TestNumber) = 0 And OrigOffense(TestNumber) = 0 Then
                                                        mWorking.OffenseLocation(TestNumber) = x
                                                        For z = 1 To 16
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        ReturnToPost = True
                                                    End If
                                                Loop
                                            End If
                                            LastTestNum = 16
                                        End If
                                    Next LastTestNum
								
                                Else
                                    'random move back to wing
                                    For LastTestNum = 1 To 16
                                        If OrigOffense(LastTestNum) = x Then
                                            ' Remaining roll: a player already in slot 2 or 3
                                            ' stays.
                                            If LastTestNum >= 2 And LastTestNum <= 3 Then
                                                'was on wing, stay there
                                                mWorking.OffenseLocation(LastTestNum) = x
                                            Else
                                                'otherwise random
                                                LoopCount = 0
                                                Do Until ReturnToPost
                                                    LoopCount = LoopCount + 1
												
                                                    ' While any of slots 1–3 is open in both layouts,
                                                    ' the draw is 1 to 3 and repeats until an open one
                                                    ' comes up. Otherwise it covers slots 4–5 for the
                                                    ' first nine passes and slots 6–11 after that.
                                                    If (mWorking.OffenseLocation(1) = 0 And OrigOffense(1) = 0) Or (mWorking.OffenseLocation(2) = 0 And OrigOffense(2) = 0) Or (mWorking.OffenseLocation(3) = 0 And OrigOffense(3) = 0) Then
                                                        TestNumber = ModGlobals.RandomRange(1, 3)
                                                    Else
                                                        If LoopCount < 10 Then
                                                            TestNumber = ModGlobals.RandomRange(4, 5)
                                                        Else
                                                            TestNumber = ModGlobals.RandomRange(6, 11)
														
                                                        End If
                                                    End If
												
                                                    If mWorking.OffenseLocation(TestNumber) = 0 And OrigOffense(TestNumber) = 0 Then
                                                        mWorking.OffenseLocation(TestNumber) = x
                                                        For z = 1 To 16
                                                            If OrigOffense(z) = x Then
                                                                OrigOffense(z) = 0
                                                            End If
                                                        Next z
                                                        ReturnToPost = True
                                                    End If
                                                Loop
                                            End If
                                            LastTestNum = 16
                                        End If
                                    Next LastTestNum
                                End If
                            End If
                        Next x
                    End If
                End If
				
            ' Set 7, at any stage except 2. Called players are found by matching PlayerID against
            ' the team's PlayerCalled list, not by roster index, and PlayerCalled(1) goes to slot
            ' 1.
            ElseIf .OffenseSet = 7 Then 'Strong Player Sideline formation
				
                If mPossession.PlayStage <> 2 Then 'inbounds... determine position based on immediate location
                    For x = 1 To 5
                        'set ball handler wing-strong
                        'set post at low-post
                        If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = x
                        End If
                    Next x
                    For x = 1 To 5 'strong player
                        If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            RandomNum = ModGlobals.RandomRange(1, 100)
                            ReturnToPost = False
                            ' PlayerCalled(2) rolls against the raw paint and midrange ratings,
                            ' not normalised shares. Example: paint 30 and midrange 50 send a roll
                            ' of 1–30 to a post slot, 31–80 to a midrange slot, and 81–100 to
                            ' slots 2–5. When the two ratings total 100 or more, the last band
                            ' cannot occur.
                            If RandomNum <= mInGame(mWorking.Possession, x).Rating_LocPaint Then 'post player
                                Do Until ReturnToPost
                                    ' A draw of 1–5 maps to post slots 8, 9, 12, 13 and 15.
                                    TestNumber = ModGlobals.RandomRange(1, 5)
                                    If TestNumber = 1 Then
                                        TestNumber = 8
                                    ElseIf TestNumber = 2 Then
                                        TestNumber = 9
                                    ElseIf TestNumber = 3 Then
                                        TestNumber = 12
                                    ElseIf TestNumber = 4 Then
                                        TestNumber = 13
                                    ElseIf TestNumber = 5 Then
                                        TestNumber = 15
                                    End If
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            ElseIf RandomNum <= (mInGame(mWorking.Possession, x).Rating_LocPaint + mInGame(mWorking.Possession, x).Rating_LocMidrange) Then
                                Do Until ReturnToPost
                                    ' A draw of 1–5 maps to midrange slots 6, 7, 10, 11 and 14.
                                    TestNumber = ModGlobals.RandomRange(1, 5)
                                    If TestNumber = 1 Then
                                        TestNumber = 6
                                    ElseIf TestNumber = 2 Then
                                        TestNumber = 7
                                    ElseIf TestNumber = 3 Then
                                        TestNumber = 10
                                    ElseIf TestNumber = 4 Then
                                        TestNumber = 11
                                    ElseIf TestNumber = 5 Then
                                        TestNumber = 14
                                    End If
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            Else
                                ' The perimeter draw is 2 to 5, so slot 1, which holds
                                ' PlayerCalled(1), is not among the candidates.
                                Do Until ReturnToPost
                                    'Cant be corner
                                    TestNumber = ModGlobals.RandomRange(2, 5)
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            End If
                        End If
                    Next x
				
                    ' All other players use the same raw-rating roll with contiguous ranges: 8–14
                    ' for post, 2–9 for midrange, and 1–5 otherwise. Each draw repeats until an
                    ' empty slot appears, and the ranges overlap, so earlier players can crowd
                    ' later ones toward neighbouring slots.
                    For x = 1 To 5 'all others
                        If mInGame(mWorking.Possession, x).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, x).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            RandomNum = ModGlobals.RandomRange(1, 100)
                            ReturnToPost = False
                            If RandomNum <= mInGame(mWorking.Possession, x).Rating_LocPaint Then 'post player
                                Do Until ReturnToPost
                                    TestNumber = ModGlobals.RandomRange(8, 14)
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            ElseIf RandomNum <= (mInGame(mWorking.Possession, x).Rating_LocPaint + mInGame(mWorking.Possession, x).Rating_LocMidrange) Then
                                Do Until ReturnToPost
                                    TestNumber = ModGlobals.RandomRange(2, 9)
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            Else
                                Do Until ReturnToPost
                                    TestNumber = ModGlobals.RandomRange(1, 5)
                                    If mWorking.OffenseLocation(TestNumber) = 0 Then
                                        mWorking.OffenseLocation(TestNumber) = x
                                        ReturnToPost = True
                                    End If
                                Loop
                            End If
                        End If
                    Next x
                End If
				
            ' Set 8, at any stage except 2, uses a fixed layout. PlayerCalled(1) goes to slot 6
            ' and PlayerCalled(2) to slot 10. Each other player's slot is fixed by roster index:
            ' 1→3, 2→5, 3→7, 4→11, 5→13. None of those slots is 6 or 10, so the called pair cannot
            ' be overwritten.
            ElseIf .OffenseSet = 8 Then 'swing right unbalanced
                'original set call was Zipper
                If mPossession.PlayStage <> 2 Then 'inbounds... determine position based on immediate location
                    For x = 1 To 5
                        If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(6) = x
                            ' The lookup below recomputes BallPosition from whoever holds the
                            ' ball, so this value stands only when PlayerWithBall is
                            ' PlayerCalled(1).
                            mWorking.BallPosition = 6
                        End If
                        If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            mWorking.OffenseLocation(10) = x
                        End If
                    Next x
                    For x = 1 To 5
                        If mInGame(mWorking.Possession, x).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, x).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            If x = 1 Then
                                mWorking.OffenseLocation(3) = 1
                            ElseIf x = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf x = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf x = 4 Then
                                mWorking.OffenseLocation(11) = 4
                            ElseIf x = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next x
                End If
            ' Set 9, at any stage except 2. PlayerCalled(1) goes to slot 1 and PlayerCalled(2) to
            ' slot 2 or 3 at random. The others go by roster index: 1→4, 2→5, 3→7, 4→14, 5→13,
            ' none of which is slot 1, 2 or 3. Any set above 9 matches no branch and leaves all
            ' five players to the catch-all.
            ElseIf .OffenseSet = 9 Then
                If mPossession.PlayStage <> 2 Then 'inbounds... determine position based on immediate location
                    For x = 1 To 5
                        If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = x
                        End If
                        If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            CntLoc = ModGlobals.RandomRange(2, 3)
                            mWorking.OffenseLocation(CntLoc) = x
                        End If
                    Next x
                    For x = 1 To 5
                        If mInGame(mWorking.Possession, x).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, x).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            If x = 1 Then
                                mWorking.OffenseLocation(4) = 1
                            ElseIf x = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf x = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf x = 4 Then
                                mWorking.OffenseLocation(14) = 4
                            ElseIf x = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next x
                End If
            End If
            '------------------------------------------------------------------------------
            'By this point if players have not been assigned location, then locations
            'were not assigned perviously
            '
            'There is a strong possibility that 1-3 players may be left without
            'any location assignments
            '
            'If a player was not assigned a location based on previous play locations,
            'then the far more likely situation is that a player(s) are not assigned
            'the locations where they need to be on the floor based on the new set.
            '
            'Therefore the first step when a player is not in a designated position will
            'be to assign them to the first FLOOR position that is unfilled.
            '
            'This would be one of the following locations
            '6 = High-Post Left
            '7 = High-Post Right
            '8 = Low-Post Left
            '9 = Low-Post Right
            '10 = Post Player
            '11 = Corner Left
            '12 = Wing Left
            '13 = ATB Left
            '14 = ATB Right
            '15 = Wing Right
            '16 = Corner Right
            '------------------
            '------------------------------------------------------------------------------
            'If there are unassigned locations still left over, then
            'The next location assigned will be PostPlayer (10)
            '-----------------------------------------------------------------------------
            'This next step will make sure that all people have been assigned a location
            '-----------------------------------------------------------------------------
            For x = 1 To 5
                ' Catch-all: any player 1–5 not found in any slot gets a random empty slot from 6
                ' to 15. This covers players with no usable previous slot, a cut's stage-2 post
                ' teammate when the ball is beyond slot 3, the stage-3 swap branch, and sets above
                ' 9.
                ReturnToPost = False
                ' Setting CntLoc to 16 stops the scan at the first slot holding the player.
                For CntLoc = 1 To 16
                    If mWorking.OffenseLocation(CntLoc) = x Then
                        ReturnToPost = True
                        CntLoc = 16
                    End If
                Next CntLoc
                If ReturnToPost = False Then
                    Do Until ReturnToPost
                        ' Slot 16 and the perimeter slots 1–5 are never drawn here.
                        TestNumber = ModGlobals.RandomRange(6, 15)
                        If mWorking.OffenseLocation(TestNumber) = 0 Then
                            mWorking.OffenseLocation(TestNumber) = x
                            ReturnToPost = True
                        End If
                    Loop
                End If
            Next x
			
            'create lookup for player
            For CntLoc = 1 To 16
                ' BallPosition becomes the slot holding PlayerWithBall. If several slots hold that
                ' player the highest one wins, and if none does the previous value is kept.
                If mWorking.PlayerWithBall = mWorking.OffenseLocation(CntLoc) Then
                    mWorking.BallPosition = CntLoc
                End If
            Next CntLoc
			
            ' DefenseSet 1 pairs each occupied slot with the DefendedBy value of the player
            ' standing there. It is skipped only when OffenseSet is above 6 at stage 2. In that
            ' case sets 7–9 kept their previous defensive slots, and higher sets were cleared by
            ' the first loop.
            If mPossession.DefenseSet = 1 Then
                'Alter Offense for Defense matchup
                'BallPositions remain the same and are independent of defensive matchup
                'Going to leave the post player with opposite number
                If mPossession.OffenseSet <= 6 Or (mPossession.OffenseSet > 6 And mPossession.PlayStage <> 2) Then
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) > 0 Then
                            ' Empty slots (0) are skipped, so only the five occupied slots receive
                            ' a defender.
                            mWorking.DefenseLocation(x) = mInGame(mWorking.Possession, mWorking.OffenseLocation(x)).DefendedBy
                        End If
                    Next x
                    ' CheckForDoubleTeam is called only after the whole matchup has been written
                    ' into DefenseLocation.
                    Call CheckForDoubleTeam()
                End If
            ElseIf mPossession.DefenseSet = 2 Then
                'set defense locations... then leave the defending players match to the center of the court
                For x = 1 To 16
                    ' DefenseSet 2 ignores matchups. Both defensive arrays are cleared, and
                    ' defenders 1 to 5 go to a fixed template chosen by the freshly computed
                    ' BallPosition.
                    mWorking.DefenseLocation(x) = 0
                    mWorking.DefenseLocation2(x) = 0
                Next x
                ' BallPositions 1 to 5 each have their own template, listed in defender order 1 to
                ' 5.
                If mWorking.BallPosition = 1 Then
                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(10) = 2
                    mWorking.DefenseLocation(13) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(15) = 5
                ElseIf mWorking.BallPosition = 2 Then
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(2) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5
                ElseIf mWorking.BallPosition = 3 Then
                    mWorking.DefenseLocation(3) = 1
                    mWorking.DefenseLocation(11) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                ElseIf mWorking.BallPosition = 4 Then
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(4) = 4
                    mWorking.DefenseLocation(12) = 5
                ElseIf mWorking.BallPosition = 5 Then
                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(11) = 2
                    mWorking.DefenseLocation(5) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                ElseIf mWorking.BallPosition Mod 2 <> 1 Then
                    ' For BallPosition above 5, even values share this template and odd values use
                    ' the next one. Example: BallPosition 8 puts defenders 1–5 in slots 14, 6, 15,
                    ' 8 and 12, while BallPosition 9 uses 7, 14, 9, 15 and 13.
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5
                Else
                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(14) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                End If
            End If
            ' Final pass: any defender number 1 to 5 missing from DefenseLocation is placed on the
            ' slot held by the offensive player with the same number. This fills the whole defence
            ' for any DefenseSet other than 1 or 2, and it also covers numbers that DefendedBy
            ' left out under DefenseSet 1.
            For x = 1 To 5
                ReturnToPost = False
                For CntLoc = 1 To 16
                    If mWorking.DefenseLocation(CntLoc) = x Then
                        ReturnToPost = True
                        CntLoc = 16
                    End If
                Next CntLoc
                If ReturnToPost = False Then
                    For CntLoc = 1 To 16
                        If mWorking.OffenseLocation(CntLoc) = x Then
                            mWorking.DefenseLocation(CntLoc) = x
                        End If
                    Next CntLoc
                End If
            Next x
        End With
    End Sub
End Class
