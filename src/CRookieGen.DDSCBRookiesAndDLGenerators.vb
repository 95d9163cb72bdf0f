Option Strict Off
Option Explicit On
Partial Public Class CRookieGen
    '
    'CLASS: CRookieGen (Rookie Generator)
    '
    'PURPOSE: To generate player profiles for draft & intl. pool
    '
    'INHERITS FROM: N/A
    '
    ''' <summary>
    ''' Reads every row of the Rookies table in the given file into a new clsRookie and appends it
    ''' to RookieList. On game day 364 it also drops each rookie from all teams' follow lists.
    ''' </summary>
    Private Sub ImportDDSCBRookies(sFileType As String)
        '==============================================================================================================
        'PURPOSE: change first and last name goddamn it!
        'LOGS: 12/22/2020 initial code
        '      03/09/2021 Added check for rookies that are already signed (System 2.2.15)
        '================================================================================================================
        Dim da As clsRookie = New clsRookie()
        Dim sPhoto As String
        'This reads from a sql into a dictionary.
        Dim rookies As List(Of Dictionary(Of String, Object)) = New ElectricUI.Au.DataAccess.SQLite(League.GetDDSCBPath() & sFileType, True, False).loadDataListSQL("SELECT * FROM Rookies")
        'You can generate a script for a table in sqlite then the data would be in the INSERT section of the script.
        For Each rookie As Dictionary(Of String, Object) In rookies
            'Loop through every team

            'Loop from rookieFollow number 1 to 100 (100 is the new length fyi)
            'if that rookie already auto follows someone we want to remove him
            If League.GameDate = 364 Then
                ' Follow lists are purged only on game day 364. Every team's slots 1 through 100
                ' are checked against each imported rookie.
                For tm = 1 To League.NumTeams
                    For rf = 1 To 100
                        ' Removes only the first slot holding this PlayerID. Later slots each
                        ' shift up one place, slot 100 is cleared, and rf = 100 ends the scan for
                        ' this team. Example: removing 12 from [7, 12, 9, 0, ...] leaves [7, 9, 0,
                        ' ...].
                        If TeamList.Item(tm).GetRookieFollow(rf) = rookie("PlayerID") Then
                            For rfr = rf To 99
                                ' SetRookieFollow takes the value first and the slot second. This
                                ' copies slot rfr + 1 into slot rfr.
                                TeamList.Item(tm).SetRookieFollow(TeamList.Item(tm).GetRookieFollow(rfr + 1), rfr)
                            Next
                            'we know 100th place is always empty so we can just set it right here
                            TeamList.Item(tm).SetRookieFollow(0, 100)
                            rf = 100
                        End If
                    Next
                Next
            End If

            ' A fresh object per row keeps each RookieList entry separate.
            da = New clsRookie
            With da
                .SetFirstName(rookie("FirstName"))
                .SetLastName(rookie("LastName"))
                .Destiny = ChooseDestiny()
                'Strip out folder prefix as it isn't needed.
                sPhoto = rookie("Photo")
                ' Ordinal match on the exact lowercase prefix. "fac/a.png" becomes "a.png", while
                ' "FAC/a.png" is kept as is.
                If sPhoto.StartsWith("fac/", StringComparison.Ordinal) Then
                    sPhoto = sPhoto.Remove(0, 4)
                End If
                .SetPhoto(sPhoto)
                .Position = rookie("Position")
                .Height = rookie("Height")
                .SetDisplayHeight(rookie("DisplayHeight"))
                .Weight = rookie("Weight")
                .Rank = 0
                .LastRank = 0
                .Credits = 0
                .Country = 1
                .SetCollege(rookie("College"))
                .Experience = rookie("CollegeYear")
                ' CollegeYear values above 4 are stored as 4.
                If .Experience > 4 Then
                    .Experience = 4    'we will not use this field and that's ok
                End If
                .Age = rookie("Age")
                .Consistency = rookie("Consistency")
                .Greed = rookie("Greed")
                .Loyalty = rookie("Loyalty")
                .PlayForWinner = rookie("PlayForWinner")
                .Personality = rookie("Personality")
                .Durability = rookie("Durability")
                .WorkEthic = rookie("WorkEthic")
                .PlayingTime = rookie("PlayingTime")
                .DunkRate = rookie("DunkRate")
                .RARate = rookie("RARate")
                ' Preferences and locations come from a single column, and the same value goes
                ' into both slot 1 and slot 2.
                .SetPrefDriveKick(rookie("DriveKick"), 1)
                .SetPrefDriveKick(rookie("DriveKick"), 2)
                .SetPrefDriveShot(rookie("DriveShot"), 1)
                .SetPrefDriveShot(rookie("DriveShot"), 2)
                .SetPrefPostUp(rookie("PostUp"), 1)
                .SetPrefPostUp(rookie("PostUp"), 2)
                .SetPrefPullUp(rookie("PullUp"), 1)
                .SetPrefPullUp(rookie("PullUp"), 2)
                .SetPrefCS(rookie("CS"), 1)
                .SetPrefCS(rookie("CS"), 2)
                .SetPrefPass(rookie("Pass"), 1)
                .SetPrefPass(rookie("Pass"), 2)
                .SetLocATB(rookie("LocATB"), 1)
                .SetLocATB(rookie("LocATB"), 2)
                .SetLocCorner(rookie("LocCorner"), 1)
                .SetLocCorner(rookie("LocCorner"), 2)
                .SetLocMidrange(rookie("LocMidrange"), 1)
                .SetLocMidrange(rookie("LocMidrange"), 2)
                .SetLocPaint(rookie("LocPaint"), 1)
                .SetLocPaint(rookie("LocPaint"), 2)
                ' Slot 1 is filled from the plain column and slot 2 from the matching _POT column.
                .SetScoring(rookie("Scoring"), 1)
                .SetPassing(rookie("Passing"), 1)
                .SetHandling(rookie("Handling"), 1)
                .SetOReb(rookie("OReb"), 1)
                .SetDReb(rookie("DReb"), 1)
                .SetBlock(rookie("Block"), 1)
                .SetSteal(rookie("Steal"), 1)
                .SetDrawFoul(rookie("DrawFoul"), 1)
                .SetDefender(rookie("Defender"), 1)
                .SetDiscipline(rookie("Discipline"), 1)
                .SetBballIQ(rookie("BBallIQ"), 1)
                .SetScoring(rookie("Scoring_POT"), 2)
                .SetPassing(rookie("Passing_POT"), 2)
                .SetHandling(rookie("Handling_POT"), 2)
                .SetOReb(rookie("OReb_POT"), 2)
                .SetDReb(rookie("DReb_POT"), 2)
                .SetBlock(rookie("Block_POT"), 2)
                .SetSteal(rookie("Steal_POT"), 2)
                .SetDrawFoul(rookie("DrawFoul_POT"), 2)
                .SetDefender(rookie("Defender_POT"), 2)
                .SetDiscipline(rookie("Discipline_POT"), 2)
                .SetBballIQ(rookie("BBallIQ_POT"), 2)
                .SetFG_RA(rookie("FG_RA"), 1)
                .SetFG_RA(rookie("FG_RA_POT"), 2)
                .SetFG_ITP(rookie("FG_ITP"), 1)
                .SetFG_ITP(rookie("FG_ITP_POT"), 2)
                .SetFG_MID(rookie("FG_MID"), 1)
                .SetFG_MID(rookie("FG_MID_POT"), 2)
                .SetFG_COR(rookie("FG_COR"), 1)
                .SetFG_COR(rookie("FG_COR_POT"), 2)
                .SetFG_ATB(rookie("FG_ATB"), 1)
                .SetFG_ATB(rookie("FG_ATB_POT"), 2)
                .SetFT(rookie("FT"), 1)
                .SetFT(rookie("FT_POT"), 2)
                'old-calc depth chart
                If (.Position = 1) Or (.Position = 2 And .GetHandling(2) >= 50) Or (.Position = 3 And .GetHandling(2) >= 65) Or (.Position = 4 And .GetHandling(2) >= 75) Then
                    .DepthPG = True
                Else
                    .DepthPG = False
                End If

                ' Non-SGs need height 72 to 80, handling of at least 50, corner plus ATB of at
                ' least 5, and Position below 4.
                If (.Position = 2) Or (.GetHandling(2) >= 50 And .Height > 71 And .Height < 81 And (.GetLocCorner(1) + .GetLocATB(1)) >= 5 And .Position < 4) Then
                    .DepthSG = True
                Else
                    .DepthSG = False
                End If

                ' Non-SFs need height of at least 76, Position 2 to 4, and weight no more than
                ' 235.
                If (.Position = 3) Or (.Height > 75 And (.GetHandling(2) >= 45 Or (.GetLocMidrange(1) + .GetLocCorner(1) + .GetLocATB(1)) >= 45) And .Position > 1 And .Position < 5 And .Weight <= 235) Then
                    .DepthSF = True
                Else
                    .DepthSF = False
                End If

                ' Non-PFs need Position 3 or above, height of at least 79, and weight from 205 to
                ' 240.
                If (.Position = 4) Or (.Height > 78 And .Weight >= 205 And .Weight <= 240 And .Position > 2) Then
                    .DepthPF = True
                Else
                    .DepthPF = False
                End If

                ' Non-Cs need Position 4, height of at least 82, and weight of at least 220.
                If (.Position = 5) Or (.Height > 81 And .Weight >= 220 And .Position > 3) Then
                    .DepthC = True
                Else
                    .DepthC = False
                End If

                'DraftList must be complete for this to work
                If IsDBNull(rookie("MPG")) Then
                    ' Only MPG is tested for null. A null MPG zeroes all seven averages; otherwise
                    ' all seven columns are read as stored.
                    .MPG = 0
                    .PPG = 0
                    .APG = 0
                    .RPG = 0
                    .BPG = 0
                    .SPG = 0
                    .TOPG = 0
                Else
                    .MPG = rookie("MPG")
                    .PPG = rookie("PPG")
                    .APG = rookie("APG")
                    .RPG = rookie("RPG")
                    .BPG = rookie("BPG")
                    .SPG = rookie("SPG")
                    .TOPG = rookie("TOPG")
                End If
                ' Shooting totals and percentages always start at zero, whatever the row holds.
                .FPG = 0
                .FGAPG = 0
                .FGPercent = 0
                .FTPercent = 0
                .FG3Percent = 0
                .FG3APG = 0
                ' The ID is taken before the Add, so an empty list gives the first rookie ID 1.
                ' Each ID equals the list size right after its own Add.
                da.RookieID = RookieList.Count() + 1
                RookieList.Add(da)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Fills slot-1 tendencies and locations and slot-2 ratings for a point guard. It reads
    ''' dPointsAvail and GetScoring(2) but sets neither, so both must already hold their values
    ''' before the call.
    ''' </summary>
    Public Sub DLPGGenerator(ByVal oPlayer As clsPlayer)
        '========================================================================================
        'To generate Point Guard skillset for players from Division League (primary/backup)
        'for draft or international player pool
        '
        'This is an old generator
        '========================================================================================

        Dim nRand As Integer
        Dim ii As Integer
        Dim nSkillRatio(6) As Integer
        With oPlayer
            'First thing we have to do is figure out potential dunk rate.
            'Only guards and forwards dunk the ball.
            'According to the 2010 season averages, on average centers make 74% of their shots off dunks while guards
            'guards make 65% while centers make only 30% of their points off of dunks.
            'I am going to set fwds to 66% and centers as 40%.
            'Of course a low one will be 0, Yao will be like 25%.
            'Counts will be dunkrate*25.

            If .Height <= 74 Then
                ' Players at 74 height or under never dunk.
                .DunkRate = 0
            Else
                ' Above 74 height, rolls at or below 65 of 1 to 100 still give no dunks. Only the
                ' rest draw a rate of 15 to 28.
                nRand = RandomRange(1, 100)
                If nRand <= 65 Then
                    .DunkRate = 0
                Else
                    .DunkRate = RandomRange(15, 28)
                End If
            End If
            .RARate = RandomRange(0, 10)
            .SetPrefPostUp(RandomRange(0, 1), 1)
            .SetPrefPullUp(RandomRange(4, 8), 1)
            .SetPrefCS(RandomRange(3, 5), 1)
            .SetPrefDriveKick(RandomRange(3, 5), 1)
            .SetPrefDriveShot(RandomRange(3, 5), 1)
            ' Pass takes whatever the other five preferences leave, so all six always total 100.
            ' With these ranges the five use at most 24, so Pass is at least 76.
            .SetPrefPass(100 - .GetPrefPostUp(1) - .GetPrefPullUp(1) - .GetPrefCS(1) - .GetPrefDriveKick(1) - .GetPrefDriveShot(1), 1)

            'Now get the locations.
            'they are all less than centers and more than forwards.
            .SetLocPaint(RandomRange(4, 7), 1)
            .SetLocCorner(RandomRange(5, 9), 1)
            .SetLocATB(RandomRange(44, 74), 1)
            ' Midrange takes the remainder, so the four locations always total 100. Paint, corner
            ' and ATB use at most 90 here, so Midrange is at least 10.
            .SetLocMidrange(100 - .GetLocPaint(1) - .GetLocCorner(1) - .GetLocATB(1), 1)

            'Percentages: Slightly different for guards
            .SetFG_RA(RandomRange(49, 59), 2)
            .SetFG_ITP(RandomRange(32, 42), 2)
            .SetFG_MID(RandomRange(35, 45), 2)
            .SetFG_COR(RandomRange(27, 37), 2)
            .SetFG_ATB(RandomRange(27, 37), 2)
            .SetFT(RandomRange(74, 84), 2)

            'OK, for everything else (basketball skill)
            'Normalize values based on how many points we have to distribute
            'This heavily weighted rebounds
            'Set up array.
            'I hope normalize values can't change reb rates
            For ii = 1 To 6
                ' Slot 6 is the running total of slots 1 to 5, so it must start at zero before the
                ' sum.
                nSkillRatio(ii) = 0
            Next
            ' Slots 1 to 5 are raw weights for OReb, DReb, Block, Steal and Passing, in that
            ' order.
            nSkillRatio(1) = RandomRange(3, 17)
            nSkillRatio(2) = RandomRange(10, 41)
            nSkillRatio(3) = RandomRange(0, 11)
            nSkillRatio(4) = RandomRange(5, 29)
            nSkillRatio(5) = RandomRange(35, 68)

            For ii = 1 To 5
                nSkillRatio(6) = nSkillRatio(6) + nSkillRatio(ii)
            Next

            For ii = 1 To 5
                ' Int truncates each share, so the five shares can total under 100. Example:
                ' weights 3, 10, 0, 5, 35 sum to 53 and become 5, 18, 0, 9, 66, a total of 98. The
                ' smallest possible sum is 53 here, 46 in the SG generator and 44 in the SF
                ' generator, so the divisor is never zero.
                nSkillRatio(ii) = Int(nSkillRatio(ii) / nSkillRatio(6) * 100)
            Next

            ' Each rating is Int(30 + 70 × points / divisor), where points = share% ×
            ' dPointsAvail. Points equal to the divisor (4.5, 11, 3.5, 2.5, 11) give 100. Example:
            ' if dPointsAvail were 10, an OReb share of 5 gives 0.5 / 4.5 × 70 + 30 = 37.78,
            ' stored as 37.
            .SetOReb(Int(((nSkillRatio(1) / 100) * dPointsAvail) / 4.5 * 70 + 30), 2)
            .SetDReb(Int(((nSkillRatio(2) / 100) * dPointsAvail) / 11 * 70 + 30), 2)
            .SetBlock(Int(((nSkillRatio(3) / 100) * dPointsAvail) / 3.5 * 70 + 30), 2)
            .SetSteal(Int(((nSkillRatio(4) / 100) * dPointsAvail) / 2.5 * 70 + 30), 2)
            .SetPassing(Int(((nSkillRatio(5) / 100) * dPointsAvail) / 11 * 70 + 30), 2)

            'Now the others.
            'For these, just set straight values.
            nRand = RandomRange(1, 100)
            ' Bands use cumulative cut-offs on one 1 to 100 roll. The first match wins, so each
            ' band covers the rolls above the previous cut-off.
            If nRand <= 10 Then
                'Handling 50-55 10%
                .SetHandling(RandomRange(50, 55), 2)
            ElseIf nRand <= 15 Then
                'Handling 56-65
                .SetHandling(RandomRange(56, 65), 2)
            ElseIf nRand <= 25 Then
                'Handling 66-67 10%
                .SetHandling(RandomRange(66, 67), 2)
            ElseIf nRand <= 55 Then
                'Handling 68-69 30%
                .SetHandling(RandomRange(68, 69), 2)
            ElseIf nRand <= 70 Then
                'Handling 70-71 15%
                .SetHandling(RandomRange(70, 71), 2)
            ElseIf nRand <= 85 Then
                'Handling 72-74 15%
                .SetHandling(RandomRange(72, 74), 2)
            Else
                'Handling 75-77 15%
                .SetHandling(RandomRange(75, 77), 2)
            End If

            'Let strong inside scorers get more fouled
            If .GetScoring(2) >= 80 Then
                ' Draw-foul potential follows scoring potential, with thresholds checked from the
                ' top band down.
                .SetDrawFoul(RandomRange(9, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2)
            Else
                .SetDrawFoul(RandomRange(2, 10), 2)
            End If

            'Same with discipline- about 3% of players we want to have horrible discipline
            'If they shoot a lot, make em real fouls to commit
            nRand = RandomRange(1, 100)
            ' Rolls of 3 or under get a wide 30 to 99 discipline range. All other rolls stay in
            ' the narrow band.
            If nRand <= 3 Then
                .SetDiscipline(RandomRange(30, 99), 2)
            Else
                .SetDiscipline(RandomRange(70, 84), 2)
            End If

        End With

    End Sub


    ''' <summary>
    ''' Same steps as the PG generator with shooting-guard ranges. The same dPointsAvail and
    ''' GetScoring(2) preconditions apply.
    ''' </summary>
    Public Sub DLSGGenerator(ByVal oPlayer As clsPlayer)
        '========================================================================================
        'To generate Shooting Guard skillset for players from Division League (primary/backup)
        'for draft or international player pool
        '
        'This is an old generator
        '========================================================================================
        Dim nRand As Integer
        Dim ii As Integer
        Dim nSkillRatio(6) As Integer
        With oPlayer
            'All these guys are potential 80 scorers
            If .Height <= 74 Then
                .DunkRate = 0
            Else
                ' Unlike the PG generator, every SG above 74 height gets a nonzero dunk rate.
                .DunkRate = RandomRange(21, 32)
            End If
            .RARate = RandomRange(0, 10)
            .SetPrefPostUp(RandomRange(3, 6), 1)
            .SetPrefPullUp(RandomRange(7, 12), 1)
            .SetPrefCS(RandomRange(6, 10), 1)
            .SetPrefDriveKick(RandomRange(4, 6), 1)
            .SetPrefDriveShot(RandomRange(5, 9), 1)
            .SetPrefPass(100 - .GetPrefPostUp(1) - .GetPrefPullUp(1) - .GetPrefCS(1) - .GetPrefDriveKick(1) - .GetPrefDriveShot(1), 1)

            'Now get the locations.
            'They are between forwards and guards
            .SetLocPaint(RandomRange(11, 18), 1)
            .SetLocCorner(RandomRange(7, 12), 1)
            .SetLocATB(RandomRange(38, 63), 1)
            ' Paint, corner and ATB use at most 93 here, so Midrange is at least 7.
            .SetLocMidrange(100 - .GetLocPaint(1) - .GetLocCorner(1) - .GetLocATB(1), 1)

            'Percentages: Slightly different for guards
            .SetFG_RA(RandomRange(48, 58), 2)
            .SetFG_ITP(RandomRange(28, 38), 2)
            .SetFG_MID(RandomRange(27, 37), 2)
            .SetFG_COR(RandomRange(28, 38), 2)
            .SetFG_ATB(RandomRange(27, 37), 2)
            .SetFT(RandomRange(73, 83), 2)

            'OK, for everything else (basketball skill)
            'Normalize values based on how many points we have to distribute
            'This heavily weighted rebounds
            'Set up array.
            'I hope normalize values can't change reb rates
            For ii = 1 To 6
                nSkillRatio(ii) = 0
            Next
            nSkillRatio(1) = RandomRange(3, 30)
            nSkillRatio(2) = RandomRange(23, 55)
            nSkillRatio(3) = RandomRange(1, 14)
            nSkillRatio(4) = RandomRange(4, 26)
            nSkillRatio(5) = RandomRange(15, 57)


            For ii = 1 To 5
                nSkillRatio(6) = nSkillRatio(6) + nSkillRatio(ii)
            Next

            For ii = 1 To 5
                nSkillRatio(ii) = Int(nSkillRatio(ii) / nSkillRatio(6) * 100)
            Next

            .SetOReb(Int(((nSkillRatio(1) / 100) * dPointsAvail) / 4.5 * 70 + 30), 2)
            .SetDReb(Int(((nSkillRatio(2) / 100) * dPointsAvail) / 11 * 70 + 30), 2)
            .SetBlock(Int(((nSkillRatio(3) / 100) * dPointsAvail) / 3.5 * 70 + 30), 2)
            .SetSteal(Int(((nSkillRatio(4) / 100) * dPointsAvail) / 2.5 * 70 + 30), 2)
            .SetPassing(Int(((nSkillRatio(5) / 100) * dPointsAvail) / 11 * 70 + 30), 2)

            'Now the others.
            'For these, just set straight values.
            nRand = RandomRange(1, 100)
            If nRand <= 5 Then
                'Handling 44-46 5%
                .SetHandling(RandomRange(44, 46), 2)
            ElseIf nRand <= 15 Then
                'Handling 47-49 10%
                .SetHandling(RandomRange(47, 49), 2)
            ElseIf nRand <= 30 Then
                'Handling 50-52 15%
                .SetHandling(RandomRange(50, 52), 2)
            ElseIf nRand <= 40 Then
                'Handling 53-56 10%
                .SetHandling(RandomRange(53, 56), 2)
            ElseIf nRand <= 50 Then
                'Handling 57-58 10%
                .SetHandling(RandomRange(57, 58), 2)
            ElseIf nRand <= 65 Then
                'Handling 59-61 15%
                .SetHandling(RandomRange(59, 61), 2)
            ElseIf nRand <= 75 Then
                'Handling 62-65 10%
                .SetHandling(RandomRange(62, 65), 2)
            ElseIf nRand <= 85 Then
                'Handling 66-68 10%
                .SetHandling(RandomRange(66, 68), 2)
            ElseIf nRand <= 95 Then
                'Handling 69-72 10%
                .SetHandling(RandomRange(69, 72), 2)
            Else
                'Handling 72-75 5%
                .SetHandling(RandomRange(72, 75), 2)
            End If

            'Let strong inside scorers get more fouled
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(9, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2)
            Else
                .SetDrawFoul(RandomRange(3, 11), 2)
            End If

            'Same with discipline- about 3% of players we want to have horrible discipline
            'If they shoot a lot, make em real fouls to commit
            nRand = RandomRange(1, 100)
            If nRand <= 3 Then
                .SetDiscipline(RandomRange(30, 99), 2)
            Else
                .SetDiscipline(RandomRange(70, 84), 2)
            End If

        End With
    End Sub


    ''' <summary>
    ''' Same steps as the PG generator with small-forward ranges and a higher rim-attack rate of 10
    ''' to 30.
    ''' </summary>
    Public Sub DLSFGenerator(ByVal oPlayer As clsPlayer)
        '===================================================================================================================================
        'To generate Small Forward skillset for players from Division League (primary/backup)
        'for draft or international player pool
        '
        'This is an old generator
        '===================================================================================================================================
        Dim nRand As Integer
        Dim ii As Integer
        Dim nSkillRatio(6) As Integer
        With oPlayer
            'Keep thes guys off the low post except for countering.
            'Ave height guards are about 76.  Avg is 80, but they make much more of a living inside than outside.
            'They get 63% of their points from drives and 35% from post ups (low and high).
            'CS and attack-the-boards.
            If .Height <= 74 Then
                .DunkRate = 0
            Else
                .DunkRate = RandomRange(22, 37)
            End If
            .RARate = RandomRange(10, 30)
            .SetPrefPostUp(RandomRange(6, 10), 1)
            .SetPrefPullUp(RandomRange(4, 6), 1)
            .SetPrefCS(RandomRange(8, 14), 1)
            .SetPrefDriveKick(RandomRange(3, 5), 1)
            .SetPrefDriveShot(RandomRange(4, 7), 1)
            .SetPrefPass(100 - .GetPrefPostUp(1) - .GetPrefPullUp(1) - .GetPrefCS(1) - .GetPrefDriveKick(1) - .GetPrefDriveShot(1), 1)

            'Now get the locations.
            'Much more paint
            .SetLocPaint(RandomRange(16, 26), 1)
            .SetLocCorner(RandomRange(12, 21), 1)
            .SetLocATB(RandomRange(37, 52), 1)
            ' Paint, corner and ATB can reach 99 here, leaving Midrange as little as 1.
            .SetLocMidrange(100 - .GetLocPaint(1) - .GetLocCorner(1) - .GetLocATB(1), 1)

            'Percentages: Slightly different for guards
            .SetFG_RA(RandomRange(56, 66), 2)
            .SetFG_ITP(RandomRange(27, 37), 2)
            .SetFG_MID(RandomRange(26, 36), 2)
            .SetFG_COR(RandomRange(33, 43), 2)
            .SetFG_ATB(RandomRange(26, 36), 2)
            .SetFT(RandomRange(67, 77), 2)

            'OK, for everything else (basketball skill)
            'Normalize values based on how many points we have to distribute
            'This heavily weighted rebounds
            'Set up array.
            'I hope normalize values can't change reb rates
            For ii = 1 To 6
                nSkillRatio(ii) = 0
            Next
            nSkillRatio(1) = RandomRange(5, 30)
            nSkillRatio(2) = RandomRange(29, 56)
            nSkillRatio(3) = RandomRange(1, 14)
            nSkillRatio(4) = RandomRange(3, 18)
            nSkillRatio(5) = RandomRange(6, 41)


            For ii = 1 To 5
                nSkillRatio(6) = nSkillRatio(6) + nSkillRatio(ii)
            Next

            For ii = 1 To 5
                nSkillRatio(ii) = Int(nSkillRatio(ii) / nSkillRatio(6) * 100)
            Next

            .SetOReb(Int(((nSkillRatio(1) / 100) * dPointsAvail) / 4.5 * 70 + 30), 2)
            .SetDReb(Int(((nSkillRatio(2) / 100) * dPointsAvail) / 11 * 70 + 30), 2)
            .SetBlock(Int(((nSkillRatio(3) / 100) * dPointsAvail) / 3.5 * 70 + 30), 2)
            .SetSteal(Int(((nSkillRatio(4) / 100) * dPointsAvail) / 2.5 * 70 + 30), 2)
            .SetPassing(Int(((nSkillRatio(5) / 100) * dPointsAvail) / 11 * 70 + 30), 2)

            'Now the others.
            'For these, just set straight values.
            nRand = RandomRange(1, 100)
            If nRand <= 10 Then
                'Handling 40-42 10%
                .SetHandling(RandomRange(40, 42), 2)
            ElseIf nRand <= 20 Then
                'Handling 43-45 10%
                .SetHandling(RandomRange(43, 45), 2)
            ElseIf nRand <= 35 Then
                'Handling 46-48 15%
                .SetHandling(RandomRange(46, 48), 2)
            ElseIf nRand <= 55 Then
                'Handling 49-50 20%
                .SetHandling(RandomRange(49, 50), 2)
            ElseIf nRand <= 70 Then
                'Handling 51-52 15%
                .SetHandling(RandomRange(51, 52), 2)
            ElseIf nRand <= 85 Then
                'Handling 55-58 15%
                .SetHandling(RandomRange(55, 58), 2)
            ElseIf nRand <= 90 Then
                'Handling 59-62 5%
                .SetHandling(RandomRange(59, 62), 2)
            ElseIf nRand <= 95 Then
                'Handling 63-66 5%
                .SetHandling(RandomRange(63, 66), 2)
            Else
                'Handling 67-69 5%
                .SetHandling(RandomRange(67, 69), 2)
            End If

            'Let strong inside scorers get more fouled
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(9, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(6, 16), 2)
            Else
                .SetDrawFoul(RandomRange(4, 11), 2)
            End If

            'Same with discipline- about 3% of players we want to have horrible discipline
            'If they shoot a lot, make em real fouls to commit
            nRand = RandomRange(1, 100)
            If nRand <= 3 Then
                .SetDiscipline(RandomRange(30, 99), 2)
            Else
                .SetDiscipline(RandomRange(60, 79), 2)
            End If

        End With
    End Sub

End Class
