' Builds a random basketball player in two stages that pass state to each other through fields of
' the partial class. PlayerGenerator rolls personality traits, picks a star tier weighted by the
' overall rating, and sets playing time, defence, basketball IQ and scoring from it. It then turns
' a tier-based credit pool into a points budget, held in dPointsAvail, with lTotalCredits as a
' running total. PGGenerator has to run after it, because it spreads dPointsAvail over rebounding,
' blocking, stealing and passing and reads the scoring rating already on the player. PGGenerator
' also draws a random position-1 row from the player-creation database and passes its ID to
' SetPlayStyle.
Imports System.Data.SQLite
Imports System.Collections.Generic
Imports QlmLicenseLib

Partial Public Class CEuroGen

    'save some things we want to retain


    Public Function PlayerGenerator(iCycles As Integer, oPlayer As clsPlayer, iOverall As Integer) As String

        'return string for potential merging
        'creates a generated player, using a row from the database for class 1/Scoring.  Function can be set to loop
        'years, just run once and return average of 3 position ratings, or with number of years specified (i.e. 3 for
        'a rookie loop), either play best or randomise.
        'Current generator always uses current year attributes (currently same as previous year but PG can use past year)

        Dim iRand, iCounter As Integer

        ' Star tier chosen below, from "1star" to "5star" in half steps. Later Select Case blocks
        ' and the return value compare against these exact strings, so any spelling change must be
        ' made everywhere.
        Dim sRunningStars As String

        ' Holds cumulative percentage thresholds in indices 1 to 6. A single 1-100 roll is checked
        ' against them in order, so each tier's chance is the gap between its threshold and the
        ' one before it.
        Dim iRatingsBand(7) As Integer 'used to select rating levels for each band
        'arranged 5star/4.5/4/3.5/3/2.5/2/1.5/1

        Dim iPositionModifier As Integer
        Dim oPlayer1 As clsPlayer

        oPlayer1 = oPlayer

        'first lets generate some average values for players
        iRand = RandomRange(1, 100)
        ' Each trait uses the same scheme: one 1-100 roll selects a band through cumulative
        ' cut-offs, and a second roll picks a value inside that band. Here rolls 1-2 give 1-20,
        ' 3-5 give 21-40, 6-18 give 41-60, 19-85 give 61-80 and 86-100 give 80-99, so about two
        ' thirds of players land in the high band.
        If iRand <= 2 Then
            oPlayer1.Consistency = RandomRange(1, 20) 'fluke
        ElseIf iRand <= 5 Then
            oPlayer1.Consistency = RandomRange(21, 40) 'low
        ElseIf iRand <= 18 Then
            oPlayer1.Consistency = RandomRange(41, 60) 'avg
        ElseIf iRand <= 85 Then
            oPlayer1.Consistency = RandomRange(61, 80) 'high
        Else
            oPlayer1.Consistency = RandomRange(80, 99) 'v high
        End If

        iRand = RandomRange(1, 100)
        ' Greed bands have chances of 10/20/40/20/10 percent, a symmetric spread centred on the
        ' average band.
        If iRand <= 10 Then
            oPlayer1.Greed = RandomRange(1, 20) 'fluke
        ElseIf iRand <= 30 Then
            oPlayer1.Greed = RandomRange(21, 40) 'low
        ElseIf iRand <= 70 Then
            oPlayer1.Greed = RandomRange(41, 60) 'avg
        ElseIf iRand <= 90 Then
            oPlayer1.Greed = RandomRange(61, 80) 'high
        Else
            oPlayer1.Greed = RandomRange(80, 99) 'v high
        End If
        iRand = RandomRange(1, 100)
        ' Loyalty uses the same 10/20/40/20/10 split as greed.
        If iRand <= 10 Then
            oPlayer1.Loyalty = RandomRange(1, 20) 'fluke
        ElseIf iRand <= 30 Then
            oPlayer1.Loyalty = RandomRange(21, 40) 'low
        ElseIf iRand <= 70 Then
            oPlayer1.Loyalty = RandomRange(41, 60) 'avg
        ElseIf iRand <= 90 Then
            oPlayer1.Loyalty = RandomRange(61, 80) 'high
        Else
            oPlayer1.Loyalty = RandomRange(80, 99) 'v high
        End If
        iRand = RandomRange(1, 100)
        ' PlayForWinner chances are 5/15/50/20/10 percent, so half of all players fall in the
        ' 41-60 band.
        If iRand <= 5 Then
            oPlayer1.PlayForWinner = RandomRange(1, 20) 'fluke
        ElseIf iRand <= 20 Then
            oPlayer1.PlayForWinner = RandomRange(21, 40) 'low
        ElseIf iRand <= 70 Then
            oPlayer1.PlayForWinner = RandomRange(41, 60) 'avg
        ElseIf iRand <= 90 Then
            oPlayer1.PlayForWinner = RandomRange(61, 80) 'high
        Else
            oPlayer1.PlayForWinner = RandomRange(80, 99) 'v high
        End If
        iRand = RandomRange(1, 100)
        ' Personality chances are 2/8/60/20/10 percent, and its average band runs 41-70, wider
        ' than the other traits' average bands.
        If iRand <= 2 Then
            oPlayer1.Personality = RandomRange(1, 20) 'fluke
        ElseIf iRand <= 10 Then
            oPlayer1.Personality = RandomRange(21, 40) 'low
        ElseIf iRand <= 70 Then
            oPlayer1.Personality = RandomRange(41, 70) 'avg
        ElseIf iRand <= 90 Then
            oPlayer1.Personality = RandomRange(61, 80) 'high
        Else
            oPlayer1.Personality = RandomRange(80, 99) 'v high
        End If
        iRand = RandomRange(1, 100)
        ' Durability is skewed high: 1/4/15/50/30 percent, so 80 percent of players get 61 or
        ' more.
        If iRand <= 1 Then
            oPlayer1.Durability = RandomRange(1, 20) 'fluke
        ElseIf iRand <= 5 Then
            oPlayer1.Durability = RandomRange(21, 40) 'low
        ElseIf iRand <= 20 Then
            oPlayer1.Durability = RandomRange(41, 60) 'avg
        ElseIf iRand <= 70 Then
            oPlayer1.Durability = RandomRange(61, 80) 'high
        Else
            oPlayer1.Durability = RandomRange(80, 99) 'v high
        End If
        iRand = RandomRange(1, 100)
        ' Work ethic has its own value ranges, and 21-24 can never come out. It must be set before
        ' the defender rule below, which reads it.
        If iRand <= 5 Then
            oPlayer1.WorkEthic = RandomRange(5, 20) 'fluke
        ElseIf iRand <= 20 Then
            oPlayer1.WorkEthic = RandomRange(25, 45) 'low
        ElseIf iRand <= 60 Then
            oPlayer1.WorkEthic = RandomRange(45, 65) 'avg
        ElseIf iRand <= 90 Then
            oPlayer1.WorkEthic = RandomRange(65, 85) 'high
        Else
            oPlayer1.WorkEthic = RandomRange(80, 99) 'v high
        End If

        ' Higher overall ratings push the thresholds up. For example, with iOverall 82 the
        ' thresholds are 1/5/18/38: a roll of 1 is top tier, 2-5 is the 4/3.5 pair, 6-18 is the
        ' 3/2.5 pair, 19-38 is the 2/1.5 pair, and 39-100 gives one star.
        If iOverall >= 90 Then
            iRatingsBand(1) = 3
            iRatingsBand(2) = 13
            iRatingsBand(3) = 29
            iRatingsBand(4) = 52
            iRatingsBand(5) = 95
            iRatingsBand(6) = 100
        ElseIf iOverall >= 85 Then
            iRatingsBand(1) = 2
            iRatingsBand(2) = 9
            iRatingsBand(3) = 23
            iRatingsBand(4) = 41
            iRatingsBand(5) = 90
            iRatingsBand(6) = 100
        ElseIf iOverall >= 80 Then
            iRatingsBand(1) = 1
            iRatingsBand(2) = 5
            iRatingsBand(3) = 18
            iRatingsBand(4) = 38
            iRatingsBand(5) = 85
            iRatingsBand(6) = 100
        ElseIf iOverall >= 75 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 3
            iRatingsBand(3) = 14
            iRatingsBand(4) = 32
            iRatingsBand(5) = 80
            iRatingsBand(6) = 100
        ElseIf iOverall >= 70 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 1
            iRatingsBand(3) = 11
            iRatingsBand(4) = 26
            iRatingsBand(5) = 75
            iRatingsBand(6) = 100
        ElseIf iOverall >= 65 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 9
            iRatingsBand(4) = 23
            iRatingsBand(5) = 68
            iRatingsBand(6) = 100
        ElseIf iOverall >= 60 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 8
            iRatingsBand(4) = 20
            iRatingsBand(5) = 62
            iRatingsBand(6) = 100
        ElseIf iOverall >= 55 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 4
            iRatingsBand(4) = 13
            iRatingsBand(5) = 56
            iRatingsBand(6) = 100
        ElseIf iOverall >= 50 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 0
            iRatingsBand(4) = 7
            iRatingsBand(5) = 50
            iRatingsBand(6) = 100
        ElseIf iOverall >= 45 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 0
            iRatingsBand(4) = 6
            iRatingsBand(5) = 40
            iRatingsBand(6) = 100
        ElseIf iOverall >= 40 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 0
            iRatingsBand(4) = 5
            iRatingsBand(5) = 25
            iRatingsBand(6) = 100
        ElseIf iOverall >= 35 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 0
            iRatingsBand(4) = 2
            iRatingsBand(5) = 16
            iRatingsBand(6) = 100
        ElseIf iOverall >= 30 Then
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 0
            iRatingsBand(4) = 0
            iRatingsBand(5) = 8
            iRatingsBand(6) = 100
        Else
            iRatingsBand(1) = 0
            iRatingsBand(2) = 0
            iRatingsBand(3) = 0
            iRatingsBand(4) = 0
            iRatingsBand(5) = 4
            iRatingsBand(6) = 100
        End If


        ' Only thresholds 1 to 4 are compared here, and any roll above threshold 4 becomes
        ' "1star". Below 30 overall, threshold 4 is 0, so every such player gets one star.
        iCounter = RandomRange(1, 100)

        If iCounter <= iRatingsBand(1) Then
            'player gets to 5 stars, but need to determine which star
            iCounter = RandomRange(1, 100)
            ' Within the top pair, a second roll splits 75 percent to 4.5 stars and 25 percent to
            ' 5 stars. The later pairs split 42/58, 32/68 and 41/59 in favour of the lower
            ' half-star.
            If iCounter <= 75 Then
                sRunningStars = "4.5star"
            Else
                sRunningStars = "5star"
            End If
        ElseIf iCounter <= iRatingsBand(2) Then
            'determine which one
            iCounter = RandomRange(1, 100)
            If iCounter <= 42 Then
                sRunningStars = "4star"
            Else
                sRunningStars = "3.5star"
            End If
        ElseIf iCounter <= iRatingsBand(3) Then
            'determine 3 or 2.5
            iCounter = RandomRange(1, 100)
            If iCounter <= 32 Then
                sRunningStars = "3star"
            Else
                sRunningStars = "2.5star"
            End If
        ElseIf iCounter <= iRatingsBand(4) Then
            'determine 2 or 1.5
            iCounter = RandomRange(1, 100)
            If iCounter <= 41 Then
                sRunningStars = "2star"
            Else
                sRunningStars = "1.5star"
            End If
        Else
            sRunningStars = "1star"
        End If

        'set the playing time for the player
        If sRunningStars = "4star" Or sRunningStars = "4.5star" Or sRunningStars = "5star" Then
            oPlayer1.PlayingTime = RandomRange(71, 90)
        ElseIf sRunningStars = "3star" Or sRunningStars = "3.5star" Then
            oPlayer1.PlayingTime = RandomRange(41, 70)
        ElseIf sRunningStars = "2star" Or sRunningStars = "2.5star" Then
            oPlayer1.PlayingTime = RandomRange(21, 40)
        Else
            ' The 1.5 and 1 star tiers share a 1-40 range, which also covers the whole 2-star
            ' range.
            oPlayer1.PlayingTime = RandomRange(1, 40)
        End If


        'rule for defender rating

        iCounter = RandomRange(1, 10)

        ' The defender rating follows work ethic. At 80 or more, iCounter 1-4 (40 percent) gives
        ' 80-99 and otherwise 70-79. At 50-79 there is a 20 percent chance of a higher band. Below
        ' 50 there is no extra roll.
        If oPlayer1.WorkEthic >= 80 Then
            If iCounter <= 4 Then
                oPlayer1.SetDefender(RandomRange(80, 99), 2)
            Else
                oPlayer1.SetDefender(RandomRange(70, 79), 2)
            End If
        ElseIf oPlayer1.WorkEthic >= 65 Then
            If iCounter <= 2 Then
                oPlayer1.SetDefender(RandomRange(70, 84), 2)
            Else
                oPlayer1.SetDefender(RandomRange(60, 69), 2)
            End If
        ElseIf oPlayer1.WorkEthic >= 50 Then
            If iCounter <= 2 Then
                oPlayer1.SetDefender(RandomRange(60, 74), 2)
            Else
                oPlayer1.SetDefender(RandomRange(50, 59), 2)
            End If
        ElseIf oPlayer1.WorkEthic >= 40 Then
            oPlayer1.SetDefender(RandomRange(50, 59), 2)
        ElseIf oPlayer1.WorkEthic >= 20 Then
            oPlayer1.SetDefender(RandomRange(40, 49), 2)
        Else
            oPlayer1.SetDefender(RandomRange(40, 44), 2)
        End If

        'set positional adjustments before going on to bball IQ 

        If oPlayer1.Position = 1 Then
            ' These amounts are taken off basketball IQ, from nothing for position 1 up to 10 for
            ' position 5. A position outside 1-5 leaves the variable at its default of 0.
            iPositionModifier = 0
        ElseIf oPlayer1.Position = 2 Then
            iPositionModifier = 4
        ElseIf oPlayer1.Position = 3 Then
            iPositionModifier = 4
        ElseIf oPlayer1.Position = 4 Then
            iPositionModifier = 6
        ElseIf oPlayer1.Position = 5 Then
            iPositionModifier = 10
        End If

        iRand = RandomRange(1, 100)
        ' 15 percent of players get a wide 40-99 roll and the rest a 55-79 roll, before the
        ' position deduction. For example, a position-5 player rolling 70 is stored as 60.
        If iRand <= 15 Then
            oPlayer1.SetBballIQ(RandomRange(40, 99) - iPositionModifier, 2)
        Else
            oPlayer1.SetBballIQ(RandomRange(55, 79) - iPositionModifier, 2)
        End If


        'calculate credits and points avaliable to distribute into skill ratings
        lCreditsAvail = 0
        ' dPointsAvail, lCreditsAvail and lTotalCredits are class fields, not locals. They are
        ' reset here and left filled at the end for PGGenerator to read.
        dPointsAvail = 0

        'work out positional adjustments and see if they cancel into 1 flat modifier
        If oPlayer1.Position = 1 Then
            ' The modifier is reused here for scoring. Because it is subtracted, position 2 gains
            ' 3 points while positions 1 and 5 lose 4 and 8.
            iPositionModifier = 4
        ElseIf oPlayer1.Position = 2 Then
            iPositionModifier = -3
        ElseIf oPlayer1.Position = 5 Then
            iPositionModifier = 8
        Else
            iPositionModifier = 0
        End If


        iRand = RandomRange(1, 100)
        ' A third roll picks the scoring profile: 90-100 (11 percent) uses the high ranges, 6-89
        ' (84 percent) the middle ones, and 1-5 (5 percent) the low ones. The credit ranges for
        ' each tier are the same in all three profiles.
        If iRand >= 90 Then
            Select Case sRunningStars
                Case "5star"
                    ' Only 5-star players can get more than 3000 credits. A 16 percent roll widens
                    ' their range from 2340-3000 to 2340-3600.
                    oPlayer1.SetScoring(RandomRange(80, 99) - iPositionModifier, 2)
                    If RandomRange(1, 100) <= 16 Then
                        lCreditsAvail = RandomRange(2340, 3600)
                    Else
                        lCreditsAvail = RandomRange(2340, 3000)
                    End If
                Case "4.5star"
                    oPlayer1.SetScoring(RandomRange(75, 87) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(2140, 2338)
                Case "4star"
                    oPlayer1.SetScoring(RandomRange(70, 79) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1950, 2138)
                Case "3.5star"
                    oPlayer1.SetScoring(RandomRange(65, 74) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1600, 1948)
                Case "3star"
                    oPlayer1.SetScoring(RandomRange(60, 69) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1250, 1598)
                Case "2.5star"
                    oPlayer1.SetScoring(RandomRange(50, 59) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(930, 1248)
                Case "2star"
                    oPlayer1.SetScoring(RandomRange(45, 49) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(630, 928)
                Case "1.5star"
                    oPlayer1.SetScoring(RandomRange(40, 46) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(370, 628)
                Case "1star"
                    ' One-star scoring skips the position modifier, so it stays between 30 and 41
                    ' whatever the position.
                    oPlayer1.SetScoring(RandomRange(30, 41), 2)
                    lCreditsAvail = RandomRange(1, 369)
            End Select 'running stars
        ElseIf iRand > 5 Then
            Select Case sRunningStars
                Case "5star"
                    oPlayer1.SetScoring(RandomRange(75, 94) - iPositionModifier, 2)
                    If RandomRange(1, 100) <= 16 Then
                        lCreditsAvail = RandomRange(2340, 3600)
                    Else
                        lCreditsAvail = RandomRange(2340, 3000)
                    End If
                Case "4.5star"
                    oPlayer1.SetScoring(RandomRange(77, 84) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(2140, 2338)
                Case "4star"
                    oPlayer1.SetScoring(RandomRange(68, 72) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1950, 2138)
                Case "3.5star"
                    oPlayer1.SetScoring(RandomRange(60, 69) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1600, 1948)
                Case "3star"
                    oPlayer1.SetScoring(RandomRange(55, 62) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1250, 1598)
                Case "2.5star"
                    oPlayer1.SetScoring(RandomRange(48, 57) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(930, 1248)
                Case "2star"
                    oPlayer1.SetScoring(RandomRange(42, 46) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(630, 928)
                Case "1.5star"
                    oPlayer1.SetScoring(RandomRange(40, 44) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(370, 628)
                Case "1star"
                    oPlayer1.SetScoring(RandomRange(30, 39), 2)
                    lCreditsAvail = RandomRange(1, 369)
            End Select
        Else
            Select Case sRunningStars
                Case "5star"
                    oPlayer1.SetScoring(RandomRange(65, 84) - iPositionModifier, 2)
                    If RandomRange(1, 100) <= 16 Then
                        lCreditsAvail = RandomRange(2340, 3600)
                    Else
                        lCreditsAvail = RandomRange(2340, 3000)
                    End If
                Case "4.5star"
                    oPlayer1.SetScoring(RandomRange(65, 79) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(2140, 2338)
                Case "4star"
                    oPlayer1.SetScoring(RandomRange(63, 72) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1950, 2138)
                Case "3.5star"
                    oPlayer1.SetScoring(RandomRange(55, 64) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1600, 1948)
                Case "3star"
                    oPlayer1.SetScoring(RandomRange(50, 59) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(1250, 1598)
                Case "2.5star"
                    ' In the low profile, 2.5-star scoring still has the modifier subtracted, so a
                    ' position-5 player can go as low as 22. The 2 and 1.5 star cases below leave
                    ' it out.
                    oPlayer1.SetScoring(RandomRange(30, 44) - iPositionModifier, 2)
                    lCreditsAvail = RandomRange(930, 1248)
                Case "2star"
                    oPlayer1.SetScoring(RandomRange(30, 39), 2)
                    lCreditsAvail = RandomRange(630, 928)
                Case "1.5star"
                    oPlayer1.SetScoring(RandomRange(30, 37), 2)
                    lCreditsAvail = RandomRange(370, 628)
                Case "1star"
                    oPlayer1.SetScoring(RandomRange(30, 34), 2)
                    lCreditsAvail = RandomRange(1, 369)
            End Select
        End If 'running stars

        'hack in a reduction for centers, because they're getting too much of the available credits.  They're more valuable per credit than the other positions
        If oPlayer1.Position = 5 Then
            ' Above 3000 credits, centres lose a flat 200. Otherwise they keep 93 percent,
            ' truncated by Int. For example, 2500 credits becomes 2325.
            If lCreditsAvail > 3000 Then
                'above average so deduct 200
                lCreditsAvail = lCreditsAvail - 200
            Else
                'below average, deduct 7% of the credits received
                lCreditsAvail = Int(lCreditsAvail * 0.93)
            End If
        End If

        'convert credit allocation to skill rating points
        'we have 82 credits per point if an attribute is to be rated 99

        lTotalCredits = lCreditsAvail

        ' Charges the credits that the scoring rating costs. For scoring 70: (40/70)*2460 ≈
        ' 1405.7, minus (70/20+2.3)*82 = 475.6, gives ≈ 930.1. So a 2000-credit pool is left with
        ' about 1070.
        lCreditsAvail = lCreditsAvail - ((((oPlayer1.GetScoring(2) - 30) / 70) * 2460) - ((oPlayer1.GetScoring(2) / 20) + 2.3) * 82)


        If oPlayer1.GetDefender(2) >= 80 Then

            ' Elite defenders pay 200 plus 15 for each point above 85. A rating of 90 costs 275,
            ' while a rating of 80 costs only 125. lTotalCredits grows by 150 in both cases.
            lCreditsAvail = lCreditsAvail - (200 + (oPlayer1.GetDefender(2) - 85) * 15)
            lTotalCredits = lTotalCredits + 150

        End If

        ' Converts the remaining credits at 82 per point. About 1070 credits gives roughly 13.05
        ' points for PGGenerator to share out. A pool that the scoring charge has used up gives a
        ' negative value.
        dPointsAvail = lCreditsAvail / 82

        oPlayer1 = Nothing

        ' The tier string is the function's only return value. Everything else it produces is left
        ' on the player and in the class fields.
        Return sRunningStars

    End Function


    ''' <summary>
    ''' Must follow PlayerGenerator. It reads dPointsAvail from the class fields and the player's
    ''' scoring rating, and without them the rebound, block, steal and passing ratings would start
    ''' from a stale or zero points budget.
    ''' </summary>
    Public Sub PGGenerator(oPlayer As clsPlayer)
        Dim iTemp(6) As Integer
        Dim lIndex As Integer

        'new generator to spread a pool of credits over skill ratings

        'function gets an average of all selected, then spreads the credits to be assigned into a broader range of values
        'consists of 2 parts - a random amount of credits from the pool to stay within efficient credit level and the rest
        'which goes to a random player who gets credits active at the generated player's position. Base the pool of credits
        'for one player on the average player which can be generated earlier in the process, so the average generation
        'becomes the generator if you scour enough years.

        'if they're a scoring position, base pool on player able to play 35 minutes.  Defense position - 32 minutes.
        '2PG Is 34 minutes and Center is 33 minutes

        Dim oPlayer1 As clsPlayer

        Dim iRatingsChoice As Integer

        Dim alPlayerList As New List(Of Dictionary(Of String, Object))




        ' The row count sets the upper bound for the random PlayerID. This relies on the IDs
        ' running without gaps from 1 to the count, because alPlayerList(0) is read without
        ' checking that a row came back.
        alPlayerList = g_playercreationDB.loadDataListSQL("SELECT count (*) as total FROM Players")
        iSourceCount = alPlayerList(0)("total")

        bSourceOK = False

        ' Keeps drawing random rows until one has Position 1. The Players table must hold at least
        ' one such row, or the loop never ends.
        Do Until bSourceOK = True
            iSourceChosen = RandomRange(1, iSourceCount)

            alPlayerList = g_playercreationDB.loadDataListSQL("SELECT * FROM Players WHERE PlayerID = " & iSourceChosen)

            If alPlayerList(0)("Position") = 1 Then bSourceOK = True
        Loop

        ' Passes only the chosen source row's ID. The row data loaded above is not used after the
        ' position check.
        SetPlayStyle(oPlayer, iSourceChosen)

        oPlayer1 = oPlayer

        'calculate the rebounding and passing ratings

        lIndex = 1
        ' Clears slots 1 to 6. Slot 6 is the running total for the sum below, so it has to start
        ' at zero.
        Do
            iTemp(lIndex) = 0
            lIndex = lIndex + 1
        Loop While lIndex <= 6


        ' Raw weights for offensive rebound, defensive rebound, block, steal and passing, in that
        ' order. Passing's 35-68 range makes it the largest share most of the time.
        iTemp(1) = RandomRange(3, 17)
        iTemp(2) = RandomRange(10, 41)
        iTemp(3) = RandomRange(0, 11)
        iTemp(4) = RandomRange(5, 29)
        iTemp(5) = RandomRange(35, 68)

        'get the total
        lIndex = 1
        Do
            iTemp(6) = iTemp(6) + iTemp(lIndex)
            lIndex = lIndex + 1
        Loop While lIndex <= 5

        'percentage for available points

        lIndex = 1
        Do
            ' Turns each weight into a whole percentage of the total, truncated by Int, so the
            ' five shares add up to 100 or a little less. For example, 20 out of 98 becomes 20.
            iTemp(lIndex) = Int((iTemp(lIndex) / iTemp(6)) * 100)
            lIndex = lIndex + 1
        Loop While lIndex <= 5


        ' Each rating is 30 plus 70 times the skill's share of points divided by its divisor, so a
        ' share equal to the divisor gives 100. For example, a 20 percent defensive rebound share
        ' of 13 points: 0.2*13/11*70+30 ≈ 46.5, stored as 46.
        oPlayer1.SetOReb(Int(((iTemp(1) / 100) * dPointsAvail / 4.5) * 70 + 30), 2)
        oPlayer1.SetDReb(Int(((iTemp(2) / 100) * dPointsAvail / 11) * 70 + 30), 2)
        oPlayer1.SetBlock(Int(((iTemp(3) / 100) * dPointsAvail / 3.5) * 70 + 30), 2)
        oPlayer1.SetSteal(Int(((iTemp(4) / 100) * dPointsAvail / 2.5) * 70 + 30), 2)
        oPlayer1.SetPassing(Int(((iTemp(5) / 100) * dPointsAvail / 11) * 70 + 30), 2)

        iRatingsChoice = RandomRange(1, 100)

        ' Handling ignores the points budget. The bands have chances of 10/5/10/30/15/15/15
        ' percent, which keeps most values between 66 and 77.
        If iRatingsChoice <= 10 Then
            oPlayer1.SetHandling(RandomRange(50, 55), 2)
        ElseIf iRatingsChoice <= 15 Then
            oPlayer1.SetHandling(RandomRange(56, 65), 2)
        ElseIf iRatingsChoice <= 25 Then
            oPlayer1.SetHandling(RandomRange(66, 67), 2)
        ElseIf iRatingsChoice <= 55 Then
            oPlayer1.SetHandling(RandomRange(68, 69), 2)
        ElseIf iRatingsChoice <= 70 Then
            oPlayer1.SetHandling(RandomRange(70, 71), 2)
        ElseIf iRatingsChoice <= 85 Then
            oPlayer1.SetHandling(RandomRange(72, 74), 2)
        Else
            oPlayer1.SetHandling(RandomRange(75, 77), 2)
        End If

        ' Draw-foul rises with the scoring rating. Scoring of 80 or more gives 9-15, 65-79 gives
        ' 7-15, and anything lower gives 2-10.
        If oPlayer1.GetScoring(2) >= 80 Then
            oPlayer1.SetDrawFoul(RandomRange(9, 15), 2)
        ElseIf oPlayer1.GetScoring(2) >= 65 Then
            oPlayer1.SetDrawFoul(RandomRange(7, 15), 2)
        Else
            oPlayer1.SetDrawFoul(RandomRange(2, 10), 2)
        End If

        iRatingsChoice = RandomRange(1, 100)

        ' Only 3 percent of players get a wide 30-99 discipline roll. The rest fall in 70-84.
        If iRatingsChoice <= 3 Then
            oPlayer1.SetDiscipline(RandomRange(30, 99), 2)
        Else
            oPlayer1.SetDiscipline(RandomRange(70, 84), 2)
        End If

        oPlayer1 = Nothing


    End Sub

End Class
