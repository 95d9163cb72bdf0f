' Imports the rookies of one draft year from a historical database and turns each into a generated
' rookie added to RookieList. For each player in UniqueIDs, it totals season statistics and
' player-creation rows, keeps per-game career highs, and jitters those highs randomly. It then
' maps them onto ratings and picks a source player whose style SetPlayStyle copies. Depth-chart
' flags come from position, handling, size and shot locations. Finally it resets stat averages,
' applies SetInitialRatings, and runs DevelopPlayer once per year of experience.
Option Strict Off
Option Explicit On

Partial Public Class CRookieGen

    ''' <summary>
    ''' Late-bound under Option Strict Off, so it must hold an object exposing loadDataListSQL
    ''' before ImportHistoricalRookies runs; each query result is used as a list of column-name
    ''' dictionaries.
    ''' </summary>
    Dim historicalDB As Object

    Private Sub ImportHistoricalRookies(ByVal iSeasonID As Integer)
        Dim NewRookie As New clsRookie
        Dim NewRookieName As String
        Dim i As Integer
        Dim dblBaseline As Double, tmpFactor As Double
        Dim tmpRand As Integer, iPos As Integer
        Dim dblPPG As Double, dblAPG As Double, dblORPG As Double, dblDRPG As Double, dblSPG As Double, dblBPG As Double, dblTOPG As Double
        Dim lngTurnovers As Long, lngGames As Long, lngMinutes As Long, lngFTA As Long, lngFTM As Long
        Dim dblFGPct As Double
        Dim lngFGA As Long, lngFGM As Long, lng3PA As Long, lng3PM As Long
        Dim iGP As Integer, iCredits As Integer
        Dim dblLeft As Double, dblRight As Double
        Dim tmpCheck As Boolean
        Dim tmpFouls As Double, dblAdjust As Double
        Dim iRowCount As Integer
        Dim bPosMatch As Boolean
        Dim tmpList As New List(Of Dictionary(Of String, Object))
        Dim tmpList2 As New List(Of Dictionary(Of String, Object))

        'OK get all the rookies out of the stats table

        'Get a LIst of players
        tmpList = historicalDB.loadDataListSQL("SELECT * FROM UniqueIDs WHERE DraftYear = " & iSeasonID)


        'OK now do the random stuff (generate all the player ranges, etc)
        For Each pRow In tmpList
            NewRookie = New clsRookie
            With NewRookie
                ' The UniqueID is the key for the SeasonStats and Players queries below, where its
                ' apostrophes are doubled to fit inside the SQL string literal.
                NewRookieName = pRow.Item("UniqueID")
                .SetFirstName(pRow.Item("FirstName"))
                .SetLastName(pRow.Item("LastName"))
                ' Destiny is drawn at random, independent of the historical row.
                .Destiny = ChooseDestiny()

                .SetPhoto(LCase(pRow.Item("FirstName")) & "_" & LCase(pRow.Item("LastName")) & ".jpg")
                .Position = pRow.Item("Position")
                ' Height is stored in total inches, e.g. 6 feet 8 gives 6 * 12 + 8 = 80, while the
                ' display keeps the "6-8" form.
                .Height = pRow.Item("Feet") * 12 + pRow.Item("Inches")
                .SetDisplayHeight(pRow.Item("Feet") & "-" & pRow.Item("Inches"))
                .Weight = pRow.Item("Weight")
                .Rank = 0
                .LastRank = 0
                .Credits = 0
                .Country = pRow.Item("Country")
                .SetCollege(pRow.Item("College"))
                ' Experience is age over 18, capped at 4; a 22-year-old gets 4 and a 19-year-old
                ' gets 1. An age of 18 or less gives zero or below, and the development loop at
                ' the end then does nothing.
                .Age = pRow.Item("DraftYear") - pRow.Item("BirthYear")
                .Experience = .Age - 18
                If .Experience > 4 Then .Experience = 4

                'OK now get a List of their seasonstats.
                'lets get cumulative stats (i.e minutes played, career marks, avgs etc)
                tmpList2 = historicalDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE PlayerID = '" & Replace(NewRookieName, "'", "''") & "'")

                ' These accumulators are declared outside the player loop, so they must be cleared
                ' here or the previous rookie's totals and highs would carry over.
                dblPPG = 0
                dblAPG = 0
                dblORPG = 0
                dblDRPG = 0
                dblSPG = 0
                dblBPG = 0
                dblTOPG = 0
                lngGames = 0
                lngTurnovers = 0
                lngMinutes = 0
                lngFTA = 0
                lngFTM = 0
                dblFGPct = 0
                lngFGA = 0
                lngFGM = 0
                lng3PA = 0
                lng3PM = 0

                ' Counting stats are summed over all seasons, but the per-game stats keep only the
                ' best single season, not a career average.
                For Each tmpSeason In tmpList2
                    lngMinutes += tmpSeason.Item("Minutes")
                    lngFGA += tmpSeason.Item("FGA")
                    lngFGM += tmpSeason.Item("FGM")
                    lngFTA += tmpSeason.Item("FTA")
                    lngFTM += tmpSeason.Item("FTM")
                    lng3PA += tmpSeason.Item("FG3PA")
                    lng3PM += tmpSeason.Item("FG3PM")
                    lngGames += tmpSeason.Item("G")
                    lngTurnovers += tmpSeason.Item("Turnovers")

                    'assimilate the career highs
                    If tmpSeason.Item("PPG") > dblPPG Then dblPPG = tmpSeason.Item("PPG")
                    If tmpSeason.Item("APG") > dblAPG Then dblAPG = tmpSeason.Item("APG")
                    If tmpSeason.Item("ORPG") > dblORPG Then dblORPG = tmpSeason.Item("ORPG")
                    If tmpSeason.Item("DRPG") > dblDRPG Then dblDRPG = tmpSeason.Item("DRPG")
                    If tmpSeason.Item("BPG") > dblBPG Then dblBPG = tmpSeason.Item("BPG")
                    If tmpSeason.Item("SPG") > dblSPG Then dblSPG = tmpSeason.Item("SPG")
                Next

                'add their player creation stats
                tmpList2 = g_playercreationDB.loadDataListSQL("SELECT * FROM Players WHERE UniqueID = '" & Replace(NewRookieName, "'", "''") & "'")

                ' Creation rows store per-game values, so each is multiplied by that row's GP to
                ' become a total before being added. Shots at the rim, in the paint and in
                ' midrange count as two-point FGA, and corner plus above-the-break shots count as
                ' threes.
                For Each tmpPlayer In tmpList2
                    lngGames += tmpPlayer.Item("GP")
                    iGP = tmpPlayer.Item("GP")
                    lngMinutes += tmpPlayer.Item("Mins")
                    lngFGA += (tmpPlayer.Item("RAFGA") + tmpPlayer.Item("ITPFGA") + tmpPlayer.Item("MIDFGA")) * iGP
                    lngFGM += (tmpPlayer.Item("RAFGM") + tmpPlayer.Item("ITPFGM") + tmpPlayer.Item("MIDFGM")) * iGP
                    lngFTA += tmpPlayer.Item("FTA") * iGP
                    lngFTM += tmpPlayer.Item("FTM") * iGP
                    lng3PA += (tmpPlayer.Item("CORFGA") + tmpPlayer.Item("ATBFGA")) * iGP
                    lng3PM += (tmpPlayer.Item("CORFGM") + tmpPlayer.Item("ATBFGM")) * iGP
                    lngTurnovers += tmpPlayer.Item("TOPG") * iGP

                    'assimilate the career highs
                    If tmpPlayer.Item("PPG") > dblPPG Then dblPPG = tmpPlayer.Item("PPG")
                    If tmpPlayer.Item("APG") > dblAPG Then dblAPG = tmpPlayer.Item("APG")
                    If tmpPlayer.Item("ORPG") > dblORPG Then dblORPG = tmpPlayer.Item("ORPG")
                    If tmpPlayer.Item("DRPG") > dblDRPG Then dblDRPG = tmpPlayer.Item("DRPG")
                    If tmpPlayer.Item("BPG") > dblBPG Then dblBPG = tmpPlayer.Item("BPG")
                    If tmpPlayer.Item("SPG") > dblSPG Then dblSPG = tmpPlayer.Item("SPG")
                Next

                'Adjust Career Highs Randomly a little
                'ppg
                dblAdjust = RandomRange(90, 110) / 100
                ' Each career high is scaled by RandomRange(90, 110) / 100, so a draw of 105 turns
                ' a 20.0 PPG high into 21.0.
                dblPPG = dblPPG * dblAdjust

                'apg
                dblAdjust = RandomRange(90, 110) / 100
                dblAPG = dblAPG * dblAdjust

                'orpg
                dblAdjust = RandomRange(90, 110) / 100
                dblORPG = dblORPG * dblAdjust

                'drpg
                dblAdjust = RandomRange(90, 110) / 100
                dblDRPG = dblDRPG * dblAdjust

                'bpg
                dblAdjust = RandomRange(90, 110) / 100
                dblBPG = dblBPG * dblAdjust

                'spg
                dblAdjust = RandomRange(90, 110) / 100
                dblSPG = dblSPG * dblAdjust

                'career pct and turnovers per game
                If lngFGA > 0 Then dblFGPct = lngFGM / lngFGA Else dblFGPct = 0
                If lngGames > 0 Then dblTOPG = lngTurnovers / lngGames Else dblTOPG = 0

                iPos = .Position

                'start with IQ
                tmpRand = RandomRange(1, 2000)

                ' Out of 2000 draws, 1 to 3 give the widest IQ range, 4 to 50 the next widest, 51
                ' to 320 a narrower one, and all others 60 to 80.
                If tmpRand <= 3 Then
                    .SetBballIQ(RandomRange(30, 100), 2)
                ElseIf tmpRand <= 50 Then
                    .SetBballIQ(RandomRange(40, 95), 2)
                ElseIf tmpRand <= 320 Then
                    .SetBballIQ(RandomRange(50, 90), 2)
                Else
                    .SetBballIQ(RandomRange(60, 80), 2)
                End If

                ' Most ratings follow stat / cap * 70 + 30, so zero gives 30 and the cap gives
                ' 100. For blocks the cap is 3.5, so 1.75 BPG gives Int(35) + 30 = 65. Nothing
                ' clamps a stat above its cap.
                .SetBlock(Int(dblBPG / 3.5 * 70) + 30, 2)

                ' Steals plus blocks over 4, scaled by 50, plus a random 30 to 50. A result over
                ' 100 is replaced below with a random 97 to 100.
                .SetDefender(Int((dblSPG + dblBPG) / 4 * 50) + RandomRange(30, 50), 2)

                If .GetDefender(2) > 100 Then .SetDefender(RandomRange(97, 100), 2)

                tmpFactor = RandomRange(90, 110) / 100
                ' Discipline comes from the position's "PF" baseline, jittered by the same 90 to
                ' 110 percent factor, then multiplied by 2.5 and offset by 30.
                dblBaseline = GetBaseline(iPos, "PF") * tmpFactor

                .SetDiscipline(Int(dblBaseline * 2.5) + 30, 2)

                'DReb
                .SetDReb(Int(dblDRPG / 11 * 70) + 30, 2)

                'Drawfoul & Handling
                If lngMinutes > 500 And dblTOPG > 0 Then
                    'Get fouls drawn pct
                    If lngFTA > 0 Then
                        ' Free-throw attempts over 2.3 estimate trips to the line. Draw-foul is
                        ' those trips as a percentage of trips plus FGA, e.g. FTA 230 gives 100
                        ' trips; with FGA 900 that is Int(100 / 1000 * 100) = 10.
                        tmpFouls = lngFTA / 2.3
                        .SetDrawFoul(Int(tmpFouls / (tmpFouls + lngFGA) * 100), 2)
                    Else
                        ' Handling below is (6 - position) * 5 plus the assist-to-turnover ratio
                        ' times 9.25, plus 30. A point guard with 6 APG and 2 TOPG gets Int(25 +
                        ' 27.75) + 30 = 82.
                        .SetDrawFoul(RandomRange(1, 5), 2)
                    End If

                    'Handling
                    .SetHandling(Int((6 - iPos) * 5 + dblAPG / dblTOPG * 9.25) + 30, 2)
                Else
                    'Just set draw fouls to a low random number, and handling to a rank based on position
                    .SetDrawFoul(RandomRange(1, 5), 2)
                    ' With 500 minutes or fewer, or no turnovers, a fixed per-position ratio term
                    ' replaces the real one. Position 1 gets Int(25 + 20.2575) + 30 = 75.
                    If iPos = 1 Then
                        .SetHandling(Int((6 - iPos) * 5 + 20.2575) + 30, 2)
                    ElseIf iPos = 2 Then
                        .SetHandling(Int((6 - iPos) * 5 + 11.9325) + 30, 2)
                    ElseIf iPos = 3 Then
                        .SetHandling(Int((6 - iPos) * 5 + 11.5625) + 30, 2)
                    ElseIf iPos = 4 Then
                        .SetHandling(Int((6 - iPos) * 5 + 9.1575) + 30, 2)
                    Else
                        .SetHandling(Int((6 - iPos) * 5 + 7.3075) + 30, 2)
                    End If
                End If

                'OReb
                .SetOReb(Int(dblORPG / 4.5 * 70) + 30, 2)

                'Passing
                .SetPassing(Int(dblAPG / 11 * 70) + 30, 2)

                'Scoring
                .SetScoring(Int(dblPPG / 30 * 70) + 30, 2)

                ' Steals cap at 2.5 per game; the OReb, Passing and Scoring lines above use caps
                ' of 4.5, 11 and 30.
                .SetSteal(Int(dblSPG / 2.5 * 70) + 30, 2)


                'Credits & Overal Ratibngs
                iCredits = Int((dblPPG + dblAPG + dblORPG + dblDRPG + dblBPG + dblSPG) * 82 * 0.584987)

                'Get a List of the counts of the players we're going to look at to chooose who to imitate
                tmpList2 = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
                ' Credits are the sum of the six jittered highs times 82 games times 0.584987,
                ' e.g. highs summing to 20 give Int(959.38) = 959. The first search takes the
                ' creation player whose UniqueID matches this rookie.
                bSourceOK = False
                For Each tmpRow In tmpList2
                    If tmpRow.Item("UniqueID") = pRow.Item("UniqueID") Then
                        iSourceChosen = tmpRow.Item("PlayerID")
                        bSourceOK = True
                        Exit For
                    End If
                Next

                ' With no exact match, the source is chosen by credits, position, three-point
                ' share and shooting percentage. The list is sorted by credits descending, so
                ' candidates with credits at or below the rookie's are met from the highest
                ' downward.
                If bSourceOK = False Then
                    iSourceChosen = 0
                    tmpList2 = g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
                    bSourceOK = False
                    iRowCount = 0
                    For Each tmpRow In tmpList2
                        iRowCount += 1
                        bPosMatch = False
                        If iPos = tmpRow.Item("Position") Then bPosMatch = True
                        If iCredits >= tmpRow.Item("Credits") And bPosMatch Then
                            tmpCheck = True
                            'three point ratio
                            If lng3PA / lngFGA <= 0.1 And .Position >= 4 Then
                                ' When threes are at most 10 percent of the rookie's FGA, a
                                ' forward or center rejects candidates over 0.5 three-point
                                ' attempts per game, and smaller positions reject those over 1.
                                If tmpRow.Item("ATBFGA") + tmpRow.Item("CORFGA") > 0.5 Then
                                    tmpCheck = False
                                End If
                            ElseIf lng3PA / lngFGA <= 0.1 And .Position < 4 Then
                                If tmpRow.Item("ATBFGA") + tmpRow.Item("CORFGA") > 1 Then
                                    tmpCheck = False
                                End If
                            Else
                                ' Otherwise the candidate's three-point share of all shots must be
                                ' within 0.05 of the rookie's. A rookie at 0.30 accepts candidates
                                ' from 0.25 to 0.35. The check is skipped when either side has no
                                ' attempts.
                                dblLeft = tmpRow.Item("ATBFGA") + tmpRow.Item("CORFGA")
                                dblRight = tmpRow.Item("RAFGA") + tmpRow.Item("ITPFGA") + tmpRow.Item("MIDFGA") + tmpRow.Item("ATBFGA") + tmpRow.Item("CORFGA")
                                If lngFGA > 0 And dblRight > 0 Then
                                    If lng3PA / lngFGA < dblLeft / dblRight - 0.05 Or lng3PA / lngFGA > dblLeft / dblRight + 0.05 Then tmpCheck = False
                                End If
                            End If


                            'Now emulate someone with similar credits and the same position
                            If iSourceChosen = 0 Then
                                ' The first eligible candidate is kept as the fallback source, so
                                ' a rookie with any same-position candidate at or below its
                                ' credits never ends the search with 0.
                                iSourceChosen = tmpRow.Item("PlayerID")
                            End If

                            'shooting % check
                            If iCredits >= 650 Then
                                ' Rookies with 650 credits or more must be within 5 points of the
                                ' candidate's FG percentage; others within 10. A 45 percent
                                ' shooter above 650 needs a candidate between 40 and 50.
                                If dblFGPct * 100 < (tmpRow.Item("FGPct") - 5) Or dblFGPct * 100 > (tmpRow.Item("FGPct") + 5) Then
                                    tmpCheck = False
                                End If
                            Else
                                If dblFGPct * 100 < (tmpRow.Item("FGPct") - 10) Or dblFGPct * 100 > (tmpRow.Item("FGPct") + 10) Then
                                    tmpCheck = False
                                End If
                            End If

                            If tmpCheck = True Then
                                iSourceChosen = tmpRow.Item("PlayerID")
                                bSourceOK = True
                            ElseIf iCredits <= 650 Or iRowCount >= 500 Then
                                iSourceChosen = tmpRow.Item("PlayerID")
                                bSourceOK = True
                            End If 'sources are found

                        ElseIf iCredits <= 200 And tmpRow.Item("Credits") <= 200 And iPos = tmpRow.Item("Position") Then
                            'low credits: find a player at the same position to clone
                            iSourceChosen = tmpRow.Item("PlayerID")
                            ' Reached only for a same-position candidate with more credits than
                            ' the rookie, when both are at most 200. Such low-credit rookies may
                            ' copy a slightly stronger player.
                            bSourceOK = True
                        End If 'credits Clear

                        ' Stopping on the first accepted row keeps the highest-credited match,
                        ' because of the descending sort.
                        If bSourceOK Then Exit For
                    Next
                End If

                'OK Now do stuff with thier playing style
                SetPlayStyle(NewRookie, iSourceChosen)

                'Shooting Pcts
                If lngFTA > 50 Then .SetFT(Int(lngFTM / lngFTA * 100), 2)
                ' Shooting percentages are replaced only with over 50 attempts; the free-throw
                ' line above uses the same threshold. Threes above the break are set at 95 percent
                ' of the career rate and corner threes at 105 percent, so 35 percent gives 33 and
                ' 36.
                If lng3PA > 50 Then
                    .SetFG_ATB(Int(lng3PM / lng3PA * 95), 2)
                    .SetFG_COR(Int(lng3PM / lng3PA * 105), 2)
                End If


                'OK from here set the role players
                If .Position = 1 Or (.Position = 2 And .GetHandling(2) >= 50) Or (.Position = 3 And .GetHandling(2) >= 65) Or (.Position = 4 And .GetHandling(2) >= 75) Then
                    ' Guards qualify for point guard at rising handling thresholds of 50, 65 and
                    ' 75 for positions 2, 3 and 4. A center never qualifies.
                    .DepthPG = True
                Else
                    .DepthPG = False
                End If

                'PLease note that by changing the criteria, this basically prevents the conversion in the event PG is full and the computer's trying to upgrade a player
                If .Position = 2 Or (.GetHandling(2) >= 50 And .Height > 71 And .Height < 81 And (.GetLocCorner(1) + .GetLocATB(1) >= 5 And .Position < 4)) Then
                    ' Location ratings are read here, after SetPlayStyle has run. A non-guard
                    ' qualifies only below position 4, at 72 to 80 inches tall, with handling of
                    ' at least 50.
                    .DepthSG = True
                Else
                    .DepthSG = False
                End If

                ' Positions 2 to 4 qualify if taller than 75 inches, weighing 235 or less, and
                ' either handling 45 or more or summing midrange, corner and above-the-break
                ' locations to 45 or more.
                If .Position = 3 Or (.Height > 75 And (.GetHandling(2) >= 45 Or .GetLocMidrange(1) + .GetLocCorner(1) + .GetLocATB(1) >= 45) And .Position > 1 And .Position < 5 And .Weight <= 235) Then
                    .DepthSF = True
                Else
                    .DepthSF = False
                End If

                ' Small forwards and centers qualify if taller than 78 inches and weighing 205 to
                ' 240.
                If .Position = 4 Or (.Height > 78 And .Weight >= 205 And .Weight <= 240 And .Position > 2) Then
                    .DepthPF = True
                Else
                    .DepthPF = False
                End If

                ' Only a power forward can qualify besides a center, needing more than 81 inches
                ' and at least 220 pounds.
                If .Position = 5 Or (.Height > 81 And .Weight >= 220 And .Position > 3) Then
                    .DepthC = True
                Else
                    .DepthC = False
                End If

                'Reset the stat averages
                .MPG = 0
                ' Averages are cleared so the imported rookie starts with no season statistics.
                .PPG = 0
                .APG = 0
                .RPG = 0
                .BPG = 0
                .SPG = 0
                .TOPG = 0
                .FPG = 0
                .FGAPG = 0
                .FGPercent = 0
                .FTPercent = 0
                .FG3Percent = 0
                .FG3APG = 0

                'Set Up Initial Ratings
                SetInitialRatings(NewRookie)
                ' Each experience year runs one DevelopPlayer pass after SetInitialRatings, so
                ' older draftees start further developed.
                If NewRookie.Experience > 0 Then
                    For i = 1 To NewRookie.Experience
                        DevelopPlayer(NewRookie)
                    Next
                End If

                ' The ID is assigned before the add, making it the rookie's 1-based position in
                ' RookieList at that moment.
                NewRookie.RookieID = RookieList.Count + 1
                RookieList.Add(NewRookie)
            End With
        Next pRow
    End Sub

End Class
