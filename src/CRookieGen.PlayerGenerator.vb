' Generates a rookie basketball player by rolling a star tier and then setting playing time,
' defense, basketball IQ, scoring, credits, age and a zeroed stat line on the clsRookie passed in.
' PlayerGenerator first maps a random draw to a tier string, using a cutoff table chosen by the
' cycle count. Every later roll reads either that tier or the player's position. The class-level
' bRestrict flag can cap the tier before the ratings are rolled. lCreditsAvail and dPointsAvail
' are reset on every call, so they only reflect the most recent player, and the tier string is
' returned to the caller.
Partial Public Class CRookieGen

    ''' <summary>
    ''' Credits rolled for the most recently generated player; reset to 0 on each call and then
    ''' copied to the rookie's Credits.
    ''' </summary>
    Private lCreditsAvail As Integer
    ''' <summary>
    ''' Zeroed on every call to PlayerGenerator; nothing in this method reads it afterwards.
    ''' </summary>
    Private dPointsAvail As Double
    ''' <summary>
    ''' When True, any tier above 2star is lowered to 2star before playing time, scoring and credits
    ''' are rolled.
    ''' </summary>
    Private bRestrict As Boolean

    ''' <summary>
    ''' iCycles is stored as Experience, selects the tier table and is added to the age; iPot is not
    ''' read in this method. Returns the star tier string, such as "3.5star".
    ''' </summary>
    Public Function PlayerGenerator(iCycles As Integer, oRookie As clsRookie, iPot As Integer, bForeign As Boolean) As String

        Dim i As Integer
        Dim rtn As Integer
        Dim s As String
        Dim lVal As Double
        Dim iAdj As Integer


        With oRookie
            .Experience = iCycles

            ' Scales the draw range by league size: with 30 teams the draw runs from 1 to 1000,
            ' and with 15 teams from 1 to 2000, so the fixed low thresholds below are hit less
            ' often and top tiers become rarer in smaller leagues.
            lVal = 30 / League.NumTeams


            ' Lower draws mean better tiers; every table below checks ascending thresholds and
            ' falls through to 1star.
            rtn = RandomRange(1, Int(1000 * lVal))
            ' Foreign players have their draw inflated, which pushes them toward weaker tiers; for
            ' example, a draw of 3 becomes Int(4.5) = 4, turning a 5star into a 4.5star when
            ' iCycles is 0.
            If bForeign = True Then rtn = Int(rtn * 1.5)

            ' Each iCycles value has its own cutoff table; a draw of 20 gives 3.5star at 0 cycles
            ' but 3star at 2 cycles, where 3star covers 14 to 24.
            If iCycles = 0 Then
                If rtn <= 3 Then
                    s = "5star"
                ElseIf rtn <= 7 Then
                    s = "4.5star"
                ElseIf rtn <= 11 Then
                    s = "4star"
                ElseIf rtn <= 20 Then
                    s = "3.5star"
                ElseIf rtn <= 33 Then
                    s = "3star"
                ElseIf rtn <= 54 Then
                    s = "2.5star"
                ElseIf rtn <= 107 Then
                    s = "2star"
                ElseIf rtn <= 357 Then
                    s = "1.5star"
                Else
                    s = "1star"
                End If
            ElseIf iCycles = 1 Then
                ' With the high-school option on, the one-cycle table is stingier at the top: only
                ' a draw of 1 yields 5star.
                If League.UseHighSchool = True Then
                    If rtn <= 1 Then
                        s = "5star"
                    ElseIf rtn <= 3 Then
                        s = "4.5star"
                    ElseIf rtn <= 9 Then
                        s = "4star"
                    ElseIf rtn <= 16 Then
                        s = "3.5star"
                    ElseIf rtn <= 27 Then
                        s = "3star"
                    ElseIf rtn <= 50 Then
                        s = "2.5star"
                    ElseIf rtn <= 105 Then
                        s = "2star"
                    ElseIf rtn <= 355 Then
                        s = "1.5star"
                    Else
                        s = "1star"
                    End If
                Else
                    If rtn <= 3 Then
                        s = "5star"
                    ElseIf rtn <= 7 Then
                        s = "4.5star"
                    ElseIf rtn <= 11 Then
                        s = "4star"
                    ElseIf rtn <= 20 Then
                        s = "3.5star"
                    ElseIf rtn <= 33 Then
                        s = "3star"
                    ElseIf rtn <= 58 Then
                        s = "2.5star"
                    ElseIf rtn <= 108 Then
                        s = "2star"
                    ElseIf rtn <= 358 Then
                        s = "1.5star"
                    Else
                        s = "1star"
                    End If
                End If
            ElseIf iCycles = 2 Then
                ' The draw is at least 1, so the "<= 0" test never matches and two cycles produce
                ' no 5star.
                If rtn <= 0 Then
                    s = "5star"
                ElseIf rtn <= 2 Then
                    s = "4.5star"
                ElseIf rtn <= 6 Then
                    s = "4star"
                ElseIf rtn <= 13 Then
                    s = "3.5star"
                ElseIf rtn <= 24 Then
                    s = "3star"
                ElseIf rtn <= 43 Then
                    s = "2.5star"
                ElseIf rtn <= 65 Then
                    s = "2star"
                ElseIf rtn <= 346 Then
                    s = "1.5star"
                Else
                    s = "1star"
                End If
            ElseIf iCycles = 3 Then
                ' Neither "<= 0" test can match, so three cycles produce at best 4star.
                If rtn <= 0 Then
                    s = "5star"
                ElseIf rtn <= 0 Then
                    s = "4.5star"
                ElseIf rtn <= 8 Then
                    s = "4star"
                ElseIf rtn <= 12 Then
                    s = "3.5star"
                ElseIf rtn <= 22 Then
                    s = "3star"
                ElseIf rtn <= 40 Then
                    s = "2.5star"
                ElseIf rtn <= 78 Then
                    s = "2star"
                ElseIf rtn <= 327 Then
                    s = "1.5star"
                Else
                    s = "1star"
                End If
            Else
                ' Four or more cycles, and any other value including negatives, land here, where
                ' the best reachable tier is 3.5star.
                If rtn <= 0 Then
                    s = "5star"
                ElseIf rtn <= 0 Then
                    s = "4.5star"
                ElseIf rtn <= 0 Then
                    s = "4star"
                ElseIf rtn <= 8 Then
                    s = "3.5star"
                ElseIf rtn <= 15 Then
                    s = "3star"
                ElseIf rtn <= 36 Then
                    s = "2.5star"
                ElseIf rtn <= 68 Then
                    s = "2star"
                ElseIf rtn <= 318 Then
                    s = "1.5star"
                Else
                    s = "1star"
                End If
            End If
            If bRestrict = True AndAlso (s = "2.5star" Or s = "3star" Or s = "3.5star" Or s = "4star" Or s = "4.5star" Or s = "5star") Then s = "2star"

            ' Playing time bands follow the final tier after any restriction; 1star draws from 1
            ' to 40, which overlaps the 2star band.
            If s = "4star" Or s = "4.5star" Or s = "5star" Then
                .PlayingTime = RandomRange(71, 90)
            ElseIf s = "3star" Or s = "3.5star" Then
                .PlayingTime = RandomRange(41, 70)
            ElseIf s = "2star" Or s = "2.5star" Then
                .PlayingTime = RandomRange(21, 40)
            Else
                .PlayingTime = RandomRange(1, 40)
            End If


            ' Defender rating comes from its own 1-100 draw split into bands, where lower draws
            ' give higher ratings.
            i = RandomRange(1, 100)
            ' Position 5 shifts draws of 10 or more down by 5 into a better band, e.g. 60 becomes
            ' 55 and moves from the 55-64 band to 65-74; draws below 10 are left unchanged.
            If .Position = 5 And i >= 10 Then i -= 5
            If i <= 4 Then
                .SetDefender(RandomRange(80, 99), 2)
            ElseIf i <= 16 Then
                .SetDefender(RandomRange(75, 84), 2)
            ElseIf i <= 56 Then
                .SetDefender(RandomRange(65, 74), 2)
            ElseIf i <= 92 Then
                .SetDefender(RandomRange(55, 64), 2)
            ElseIf i <= 96 Then
                .SetDefender(RandomRange(45, 54), 2)
            ElseIf i <= 98 Then
                .SetDefender(RandomRange(40, 49), 2)
            Else
                .SetDefender(RandomRange(30, 39), 2)
            End If

            ' Positions 3, 4 and 5 lose 1, 2 or 3 points of basketball IQ; any position outside
            ' 1-5 keeps iAdj at its default of 0.
            If .Position = 1 Then
                iAdj = 0
            ElseIf .Position = 2 Then
                iAdj = 0
            ElseIf .Position = 3 Then
                iAdj = 1
            ElseIf .Position = 4 Then
                iAdj = 2
            ElseIf .Position = 5 Then
                iAdj = 3
            End If

            rtn = RandomRange(1, 100)
            If rtn <= 2 Then
                .SetBballIQ(RandomRange(90, 100) - iAdj, 2)
            ElseIf rtn <= 10 Then
                .SetBballIQ(RandomRange(80, 89) - iAdj, 2)
            ElseIf rtn <= 36 Then
                .SetBballIQ(RandomRange(70, 79) - iAdj, 2)
            ElseIf rtn <= 62 Then
                .SetBballIQ(RandomRange(60, 69) - iAdj, 2)
            ElseIf rtn <= 73 Then
                .SetBballIQ(RandomRange(50, 59) - iAdj, 2)
            ElseIf rtn <= 85 Then
                .SetBballIQ(RandomRange(40, 49) - iAdj, 2)
            Else
                .SetBballIQ(RandomRange(30, 39) - iAdj, 2)
            End If


            ' Both are cleared before the tier switch so no value from a previous player survives;
            ' every tier case below sets lCreditsAvail.
            lCreditsAvail = 0
            dPointsAvail = 0
            ' One draw picks the scoring band inside each tier. Credit ranges are laid out so that
            ' each tier's range starts above the previous tier's maximum, e.g. 1star tops out at
            ' 369 and 1.5star starts at 370.
            rtn = RandomRange(1, 100)
            Select Case s
                Case "5star"
                    If rtn <= 50 Then
                        .SetScoring(RandomRange(90, 97), 2)
                    Else
                        .SetScoring(RandomRange(95, 100), 2)
                    End If
                    ' A 5star has a 16-in-100 draw for the wider credit range, which reaches 2839
                    ' instead of 2589.
                    If RandomRange(1, 100) <= 16 Then
                        lCreditsAvail = RandomRange(2340, 2839)
                    Else
                        lCreditsAvail = RandomRange(2340, 2589)
                    End If

                Case "4.5star"
                    If rtn <= 10 Then
                        .SetScoring(RandomRange(90, 97), 2)
                    Else
                        .SetScoring(RandomRange(85, 94), 2)
                    End If
                    lCreditsAvail = RandomRange(2140, 2338)
                ' The 4star scoring bands top out at 80, below the 80-88 band a 3.5star gets on a
                ' draw of 10 or less.
                Case "4star"
                    If rtn <= 10 Then
                        .SetScoring(RandomRange(60, 80), 2)
                    Else
                        .SetScoring(RandomRange(70, 80), 2)
                    End If

                    lCreditsAvail = RandomRange(1950, 2139)
                Case "3.5star"
                    If rtn <= 10 Then
                        .SetScoring(RandomRange(80, 88), 2)
                    ElseIf rtn <= 20 Then
                        .SetScoring(RandomRange(55, 59), 2)
                    ElseIf rtn <= 60 Then
                        .SetScoring(RandomRange(60, 70), 2)
                    Else
                        .SetScoring(RandomRange(70, 80), 2)
                    End If
                    lCreditsAvail = RandomRange(1600, 1949)
                Case "3star"
                    If rtn <= 35 Then
                        .SetScoring(RandomRange(50, 59), 2)
                    ElseIf rtn <= 70 Then
                        .SetScoring(RandomRange(60, 69), 2)
                    Else
                        .SetScoring(RandomRange(70, 81), 2)
                    End If
                    lCreditsAvail = RandomRange(1250, 1599)
                Case "2.5star"
                    If rtn <= 15 Then
                        .SetScoring(RandomRange(40, 49), 2)
                    ElseIf rtn <= 70 Then
                        .SetScoring(RandomRange(50, 59), 2)
                    Else
                        .SetScoring(RandomRange(60, 70), 2)
                    End If
                    lCreditsAvail = RandomRange(930, 1249)
                Case "2star"
                    If rtn <= 57 Then
                        .SetScoring(RandomRange(40, 49), 2)
                    ElseIf rtn <= 98 Then
                        .SetScoring(RandomRange(50, 59), 2)
                    Else
                        .SetScoring(RandomRange(60, 64), 2)
                    End If
                    lCreditsAvail = RandomRange(630, 929)
                Case "1.5star"
                    If rtn <= 15 Then
                        .SetScoring(RandomRange(34, 38), 2)
                    ElseIf rtn <= 75 Then
                        .SetScoring(RandomRange(39, 44), 2)
                    ElseIf rtn <= 95 Then
                        .SetScoring(RandomRange(45, 49), 2)
                    Else
                        .SetScoring(RandomRange(50, 53), 2)
                    End If
                    lCreditsAvail = RandomRange(370, 629)
                Case "1star"
                    If rtn <= 95 Then
                        .SetScoring(RandomRange(30, 40), 2)
                    Else
                        .SetScoring(RandomRange(40, 49), 2)
                    End If
                    lCreditsAvail = RandomRange(1, 369)

            End Select


            .Credits = lCreditsAvail

            ' Age is 17 or 18 plus the cycle count, so a two-cycle player is 19 or 20.
            If RandomRange(1, 10) > 6 Then
                .Age = 17 + iCycles
            Else
                .Age = 18 + iCycles
            End If

            ' The season averages and percentages start at zero for the new player.
            .PPG = 0
            .APG = 0
            .RPG = 0
            .BPG = 0
            .SPG = 0
            .TOPG = 0
            .FPG = 0
            .MPG = 0
            .FGAPG = 0
            .FGPercent = 0
            .FTPercent = 0
            .FG3Percent = 0
            .FG3APG = 0
        End With

        ' Every branch of the tier tables assigns s, so a tier string is always returned.
        PlayerGenerator = s


    End Function

End Class
