' Generates draft rookies of three kinds and appends the ones that pass a random eligibility check
' to RookieList. CreateRookie makes a US player whose college depends on iYear. CreateIntlRookie
' and CreateEuroRookie each pick a country from the Countries table, drawing from a different band
' of Id values. Each method fills in name, photo, position, height and weight. It then runs
' PlayerGenerator, a position generator, SetInitialRatings and one DevelopPlayer call per year of
' Experience, in that order. Finally it rolls against Credits to decide whether the rookie is kept
' and given the next RookieID.
Partial Public Class CRookieGen

    Public Sub CreateRookie(iPos As Integer, iYear As Integer)
        Dim p As New clsRookie
        Dim r As Integer
        Dim k As Integer
        Dim h As Integer
        Dim i As Integer
        Dim iDraftVal As Integer
        Dim bGood As Boolean
        Dim sSQL As String
        Dim dr As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        p = New clsRookie

        With p
            'set basic info
            .SetFirstName(GetFirstName(True, "US", 0))
            .SetLastName(GetLastName(True, "US"))
            .Destiny = ChooseDestiny()
            ' A roll above 20 takes the BlackEnd photo pool and the rest take the WhiteEnd pool.
            ' An empty pool (End of 0) falls back to default.png.
            r = RandomRange(1, 100)
            If r > 20 Then
                If BlackEnd > 0 Then
                    .SetPhoto(RandomRange(1, BlackEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If
            Else
                If WhiteEnd > 0 Then
                    ' White photo numbers are offset to start at 1000, so WhiteEnd = 30 gives
                    ' RandomRange(1000, 1029).
                    .SetPhoto(RandomRange(1000, 999 + WhiteEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If
            End If
            ' Position codes 1 to 5 choose the body ranges here and the generator later: 1 PG, 2
            ' SG, 3 SF, 4 PF, and anything else falls to CGenerator. No height branch matches
            ' outside 1 to 5, so Height and Weight are then left unset.
            .Position = iPos
            If iPos = 1 Then
                'determine height
                h = RandomRange(1, 100)
                If h = 1 Then
                    .Height = RandomRange(65, 68)
                    ' Height is held in inches and shown as feet-inches. For example, 77 gives
                    ' Int(77/12) = 6 and 77 - 72 = 5, displayed as "6-5".
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(145, 165)
                ElseIf h >= 95 Then
                    .Height = RandomRange(76, 79)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(175, 210)
                Else
                    .Height = RandomRange(71, 76)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(155, 195)
                End If

            ElseIf iPos = 2 Then
                .Height = RandomRange(74, 80)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(185, 225)

            ElseIf iPos = 3 Then
                .Height = RandomRange(77, 82)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(195, 235)

            ElseIf iPos = 4 Then
                .Height = RandomRange(80, 83)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(215, 255)

            ElseIf iPos = 5 Then
                ' Rolls of 2 or less on 1–10 give centers the wider, heavier 81–89 inch range.
                ' Every other roll keeps them at 81–83 inches.
                r = RandomRange(1, 10)
                If r <= 2 Then
                    .Height = RandomRange(81, 89)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(265, 305)
                Else
                    .Height = RandomRange(81, 83)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(245, 285)
                End If

            End If
            ' Rank, LastRank and Credits start at zero, and Country 1 marks the domestic player.
            ' Credits is zeroed here, so the eligibility thresholds below depend on values set by
            ' the generator and development calls that follow.
            .Rank = 0
            .LastRank = 0
            .Credits = 0
            .Country = 1
            ' iYear = 0 stands for no college, and "none" is stored in the college field.
            If iYear = 0 Then
                .SetCollege("none")
            Else
                'select a school
                r = RandomRange(1, 100)
                ' The college roll splits three ways. Rolls up to 17 need Prestige of at least 80,
                ' rolls from 18 to 88 need at least 45, and rolls above 88 need below 50.
                If r <= 88 Then
                    bGood = False
                    ' Random Ids from 1 to 333 are drawn until one meets the prestige bar, with no
                    ' retry limit. dr(0) is read without a check, so every Id in that range must
                    ' have a row in Colleges.
                    While bGood = False
                        k = RandomRange(1, 333)
                        sSQL = "SELECT SchoolName, Prestige FROM Colleges WHERE Id = " & k
                        dr = g_defaultDB.loadDataListSQL(sSQL)
                        ' r is fixed before the loop, so every retry in one call applies the same
                        ' prestige bar.
                        If r <= 17 Then
                            If dr(0)("Prestige") >= 80 Then
                                bGood = True
                                .SetCollege(dr(0)("SchoolName"))
                            End If
                        Else
                            If dr(0)("Prestige") >= 45 Then
                                bGood = True
                                .SetCollege(dr(0)("SchoolName"))
                            End If
                        End If
                    End While
                Else
                    bGood = False
                    While bGood = False
                        'select school with less than 50 prestige
                        k = RandomRange(1, 333)
                        sSQL = "SELECT SchoolName, Prestige FROM Colleges WHERE Id = " & k
                        dr = g_defaultDB.loadDataListSQL(sSQL)
                        If dr(0)("Prestige") < 50 Then
                            bGood = True
                            .SetCollege(dr(0)("SchoolName"))
                        End If
                    End While
                End If

            End If

            'generate player
            PlayerGenerator(iYear, p, -1, False)
            If iPos = 1 Then
                PGGenerator(p)
            ElseIf iPos = 2 Then
                SGGenerator(p)
            ElseIf iPos = 3 Then
                SFGenerator(p)
            ElseIf iPos = 4 Then
                PFGenerator(p)
            Else
                CGenerator(p)
            End If

            SetInitialRatings(p)

            ' This method never assigns Experience, so the number of development passes comes from
            ' the calls above.
            If p.Experience > 0 Then
                For i = 1 To p.Experience
                    DevelopPlayer(p)
                Next
            End If

            'select if player should stay eligible
            bGood = False
            ' One 1–100 roll, iDraftVal, is compared against a cut-off chosen by Experience and
            ' Credits. A higher Credits band has a higher cut-off, so it keeps the player more
            ' often.
            iDraftVal = RandomRange(1, 100)
            ' Experience 4 is always kept. With 1 to 3 years the cut-offs are: Credits of 1950 or
            ' more always kept, then 95, 85, 65 and 15 for the lower bands.
            If p.Experience = 4 Then
                bGood = True
            ElseIf p.Experience >= 1 Then
                If p.Credits >= 1950 Then
                    bGood = True
                ElseIf p.Credits >= 1600 Then
                    If iDraftVal <= 95 Then
                        bGood = True
                    End If
                ElseIf p.Credits >= 1250 Then
                    If iDraftVal <= 85 Then
                        bGood = True
                    End If
                ElseIf p.Credits >= 930 Then
                    If iDraftVal <= 65 Then
                        bGood = True
                    End If
                Else
                    If iDraftVal <= 15 Then
                        bGood = True
                    End If
                End If
            ElseIf p.Experience = 0 Then
                If p.Credits >= 1950 Then
                    If iDraftVal <= 90 Then
                        bGood = True
                    End If
                ElseIf p.Credits >= 1600 Then
                    If iDraftVal <= 75 Then
                        bGood = True
                    End If
                ElseIf p.Credits >= 1250 Then
                    If iDraftVal <= 50 Then
                        bGood = True
                    End If
                ElseIf p.Credits >= 930 Then
                    If iDraftVal <= 10 Then
                        bGood = True
                    End If
                Else
                    If iDraftVal <= 5 Then
                        bGood = True
                    End If
                End If
            End If

            If bGood = True Then
                ' RookieID is one more than the current list size, so kept rookies are numbered 1,
                ' 2, 3 and so on in the order they are added. A rejected player is simply dropped.
                .RookieID = RookieList.Count() + 1
                RookieList.Add(p)
            End If
        End With

    End Sub

    Public Sub CreateIntlRookie()
        Dim p As New clsRookie
        Dim k As Integer
        Dim i As Integer
        Dim iPos As Integer
        Dim iDraftVal As Integer
        Dim regen As Boolean
        Dim sSQL As String
        Dim dr As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim coun As String
        Dim iCountry As Integer
        Dim bGood As Boolean

        p = New clsRookie
        coun = ""

        'set country
        regen = False

        ' Draws a country Id from 1 to CountryList.Count. Only Ids 21 to 24 whose GenDraftPlayers
        ' flag is true are accepted. regen is reused as the loop-exit flag. If CountryList has
        ' fewer than 21 entries, or none of those Ids is flagged, the loop never ends.
        While regen = False

            iCountry = RandomRange(1, CountryList.Count())

            If iCountry >= 21 And iCountry <= 24 Then

                sSQL = "SELECT  * FROM Countries WHERE Id = " & iCountry
                dr = g_defaultDB.loadDataListSQL(sSQL)

                regen = dr(0)("GenDraftPlayers")
                If regen = True Then
                    ' coun holds the country's name, which is used below for the college field,
                    ' the name lookup and the photo pool.
                    coun = dr(0)("Country")
                End If
            End If
        End While

        With p
            'set basic info

            .SetCollege(coun)
            .SetFirstName(GetFirstName(False, coun, 0))
            .SetLastName(GetLastName(False, coun))
            .Destiny = ChooseDestiny()
            ' The photo pool is chosen by exact country name. Nigeria, Argentina and Brazil use
            ' the BlackEnd pool, China uses the AsianEnd pool from 2000 upward, and every other
            ' country uses the WhiteEnd pool from 1000 upward.
            If coun = "Nigeria" Or coun = "Argentina" Or coun = "Brazil" Then
                If BlackEnd > 0 Then
                    .SetPhoto(RandomRange(1, BlackEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If
            ElseIf coun = "China" Then
                If AsianEnd > 0 Then
                    .SetPhoto(RandomRange(2000, 1999 + AsianEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If
            Else
                If WhiteEnd > 0 Then
                    .SetPhoto(RandomRange(1000, 999 + WhiteEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If

            End If
            ' Position is rolled uniformly from 1 to 5 here, instead of being passed in as in
            ' CreateRookie.
            iPos = RandomRange(1, 5)
            .Position = iPos
            If iPos = 1 Then
                'determine height
                i = RandomRange(1, 100)
                If i = 1 Then
                    .Height = RandomRange(65, 68)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(145, 165)
                ElseIf i >= 95 Then
                    .Height = RandomRange(76, 79)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(175, 210)
                Else
                    .Height = RandomRange(71, 76)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(155, 195)
                End If

            ElseIf iPos = 2 Then
                .Height = RandomRange(74, 80)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(185, 225)

            ElseIf iPos = 3 Then
                .Height = RandomRange(77, 82)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(195, 235)

            ElseIf iPos = 4 Then
                .Height = RandomRange(80, 83)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(215, 255)

            ElseIf iPos = 5 Then
                i = RandomRange(1, 10)
                If i <= 2 Then
                    .Height = RandomRange(81, 89)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(265, 305)
                Else
                    .Height = RandomRange(81, 83)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(245, 285)
                End If

            End If
            .Rank = 0
            .LastRank = 0
            .Credits = 0
            .Country = iCountry
            ' Age 18 to 22 sets Experience to Age - 18, from 0 to 4, so a 22-year-old gets four
            ' DevelopPlayer passes.
            .Age = RandomRange(18, 22)
            .Experience = p.Age - 18


            'generate player
            PlayerGenerator(p.Age - 17, p, -1, True)

            If iPos = 1 Then
                PGGenerator(p)
            ElseIf iPos = 2 Then
                SGGenerator(p)
            ElseIf iPos = 3 Then
                SFGenerator(p)
            ElseIf iPos = 4 Then
                PFGenerator(p)
            Else
                CGenerator(p)
            End If
            SetInitialRatings(p)
            If p.Experience > 0 Then
                For k = 1 To p.Experience
                    DevelopPlayer(p)
                Next
            End If
            bGood = False
            iDraftVal = RandomRange(1, 100)
            ' International players use one cut-off table with no Experience split. Credits of
            ' 1950 or more are always kept, then the cut-offs are 75, 35, 10 and 2.
            If p.Credits >= 1950 Then
                bGood = True
            ElseIf p.Credits >= 1600 Then
                If iDraftVal <= 75 Then
                    bGood = True
                End If
            ElseIf p.Credits >= 1250 Then
                If iDraftVal <= 35 Then
                    bGood = True
                End If
            ElseIf p.Credits >= 930 Then
                If iDraftVal <= 10 Then
                    bGood = True
                End If
            Else
                If iDraftVal <= 2 Then
                    bGood = True
                End If
            End If

            If bGood = True Then
                ' Numbering is shared with the other two creators, since all three append to
                ' RookieList.
                .RookieID = RookieList.Count() + 1
                RookieList.Add(p)
            End If

        End With

    End Sub

    Public Sub CreateEuroRookie()
        Dim p As New clsRookie
        Dim k As Integer
        Dim i As Integer
        Dim iPos As Integer
        Dim iDraftVal As Integer
        Dim regen As Boolean
        Dim sSQL As String
        Dim dr As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim coun As String
        Dim iCountry As Integer
        Dim bGood As Boolean

        p = New clsRookie
        coun = ""

        'set country
        regen = False

        ' Euro players come from country Ids 2 to 20, again only those with GenDraftPlayers set.
        ' Id 1, the domestic country in CreateRookie, is excluded. The loop can only finish if at
        ' least one Id in 2 to 20 is within CountryList.Count and flagged.
        While regen = False

            iCountry = RandomRange(1, CountryList.Count())

            If iCountry > 1 And iCountry < 21 Then

                sSQL = "SELECT  * FROM Countries WHERE Id = " & iCountry
                dr = g_defaultDB.loadDataListSQL(sSQL)

                regen = dr(0)("GenDraftPlayers")
                If regen = True Then
                    coun = dr(0)("Country")
                End If
            End If
        End While

        With p
            'set basic info

            .SetCollege(coun)
            .SetFirstName(GetFirstName(False, coun, 0))
            .SetLastName(GetLastName(False, coun))
            .Destiny = ChooseDestiny()
            ' Photo selection uses the same name-based pools as CreateIntlRookie. A country
            ' outside the listed names takes the WhiteEnd pool.
            If coun = "Nigeria" Or coun = "Argentina" Or coun = "Brazil" Then
                If BlackEnd > 0 Then
                    .SetPhoto(RandomRange(1, BlackEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If
            ElseIf coun = "China" Then
                If AsianEnd > 0 Then
                    .SetPhoto(RandomRange(2000, 1999 + AsianEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If
            Else
                If WhiteEnd > 0 Then
                    .SetPhoto(RandomRange(1000, 999 + WhiteEnd) & ".png")
                Else
                    .SetPhoto("default.png")
                End If

            End If
            iPos = RandomRange(1, 5)
            .Position = iPos
            If iPos = 1 Then
                'determine height
                i = RandomRange(1, 100)
                If i = 1 Then
                    .Height = RandomRange(65, 68)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(145, 165)
                ElseIf i >= 95 Then
                    .Height = RandomRange(76, 79)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(175, 210)
                Else
                    .Height = RandomRange(71, 76)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(155, 195)
                End If

            ElseIf iPos = 2 Then
                .Height = RandomRange(74, 80)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(185, 225)

            ElseIf iPos = 3 Then
                .Height = RandomRange(77, 82)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(195, 235)

            ElseIf iPos = 4 Then
                .Height = RandomRange(80, 83)
                .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                'determine weight
                .Weight = RandomRange(215, 255)

            ElseIf iPos = 5 Then
                i = RandomRange(1, 10)
                If i <= 2 Then
                    .Height = RandomRange(81, 89)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(265, 305)
                Else
                    .Height = RandomRange(81, 83)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
                    'determine weight
                    .Weight = RandomRange(245, 285)
                End If

            End If
            .Rank = 0
            .LastRank = 0
            .Credits = 0
            .Country = iCountry
            ' As in CreateIntlRookie, age 18 to 22 gives 0 to 4 development years.
            .Age = RandomRange(18, 22)
            .Experience = p.Age - 18


            'generate player
            PlayerGenerator(p.Age - 18, p, -1, True)

            If iPos = 1 Then
                PGGenerator(p)
            ElseIf iPos = 2 Then
                SGGenerator(p)
            ElseIf iPos = 3 Then
                SFGenerator(p)
            ElseIf iPos = 4 Then
                PFGenerator(p)
            Else
                CGenerator(p)
            End If
            SetInitialRatings(p)
            If p.Experience > 0 Then
                For k = 1 To p.Experience
                    DevelopPlayer(p)
                Next
            End If
            bGood = False
            iDraftVal = RandomRange(1, 100)
            ' The cut-off table is the same as the international one: always kept at 1950 Credits
            ' or more, then 75, 35, 10 and 2.
            If p.Credits >= 1950 Then
                bGood = True
            ElseIf p.Credits >= 1600 Then
                If iDraftVal <= 75 Then
                    bGood = True
                End If
            ElseIf p.Credits >= 1250 Then
                If iDraftVal <= 35 Then
                    bGood = True
                End If
            ElseIf p.Credits >= 930 Then
                If iDraftVal <= 10 Then
                    bGood = True
                End If
            Else
                If iDraftVal <= 2 Then
                    bGood = True
                End If
            End If

            If bGood = True Then
                .RookieID = RookieList.Count() + 1
                RookieList.Add(p)
            End If

        End With

    End Sub


End Class
