Option Strict Off
Option Explicit On

Partial Public Class CRookieGen

    ''' <summary>
    ''' Builds next year's draft class in RookieList: from the save's PBDraft.rkf (bImport), else
    ''' generated, until it holds three prospects per team (every tenth draw an international one,
    ''' with foreign leagues a European one). On the draft-class day (119) the season follows.
    ''' </summary>
    Public Sub Initialize(ByVal bImport As Boolean)
        Dim iDraws As Integer

        RookieList = New clsRookieList
        If bImport Then
            ImportRookies()
        Else
            Do While RookieList.Count < League.NumTeams * 3 And iDraws < League.NumTeams * 60
                iDraws = iDraws + 1
                If iDraws Mod 10 = 0 Then
                    If League.IgnoreForeign Or iDraws Mod 20 = 0 Then CreateIntlRookie() Else CreateEuroRookie()
                Else
                    CreateRookie(RandomRange(1, 5), RandomRange(0, 4))
                End If
            Loop
        End If
        If League.GameDate = 119 Then AdvanceDate(1)
    End Sub

    ''' <summary>
    ''' The real draft class of season iSeasonID from historical.db.
    ''' </summary>
    Public Sub InitHistorical(ByVal iSeasonID As Integer)
        RookieList = New clsRookieList
        historicalDB = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db", True, False)
        ImportHistoricalRookies(iSeasonID)
        If League.GameDate = 119 Then AdvanceDate(1)
    End Sub

    ''' <summary>
    ''' The prospects of the linked college-game league's pool file sFileType.
    ''' </summary>
    Public Sub InitDDSCB(ByVal sFileType As String)
        ImportDDSCBRookies(sFileType)
        If League.GameDate = 119 Then AdvanceDate(1)
    End Sub

    ''' <summary>
    ''' A development-league player (as CEuroGen.CreateEuro makes European ones): American, 22 to
    ''' 30, built by the DL generators of his position, on team iTeam (0 a free agent), with his
    ''' stat rows. His credit
    ''' budget is 400 to 900, up to iOverall percent more.
    ''' </summary>
    Public Sub CreateDL(ByVal iPos As Integer, ByVal iOverall As Integer, ByVal iTeam As Integer, ByVal iCountry As Integer, ByVal bInitCreate As Boolean)
        Dim p As New clsPlayer
        Dim y As Integer
        Dim dr As List(Of Dictionary(Of String, Object))

        With p
            Do
                dr = g_defaultDB.loadDataListSQL("SELECT SchoolName, Prestige FROM Colleges WHERE Id = " & RandomRange(1, 333))
            Loop Until dr.Count > 0 AndAlso dr(0)("Prestige") < 70
            .SetCollege(dr(0)("SchoolName"))
            .SetFirstName(GetFirstName(True, "US", 0))
            .SetLastName(GetLastName(True, "US"))
            If RandomRange(1, 100) > 30 And BlackEnd > 0 Then
                .SetPhoto(RandomRange(1, BlackEnd) & ".png")
            ElseIf WhiteEnd > 0 Then
                .SetPhoto(RandomRange(1000, 999 + WhiteEnd) & ".png")
            Else
                .SetPhoto("default.png")
            End If
            .Position = iPos
            Select Case iPos
                Case 1 : .Height = RandomRange(71, 76) : .Weight = RandomRange(155, 195)
                Case 2 : .Height = RandomRange(74, 80) : .Weight = RandomRange(185, 225)
                Case 3 : .Height = RandomRange(77, 82) : .Weight = RandomRange(195, 235)
                Case 4 : .Height = RandomRange(80, 83) : .Weight = RandomRange(215, 255)
                Case Else : .Height = RandomRange(81, 85) : .Weight = RandomRange(245, 285)
            End Select
            .SetDisplayHeight(Int(.Height / 12) & "-" & (.Height - (Int(.Height / 12) * 12)))
            .Country = iCountry
            .Age = RandomRange(22, 30)
            .SetExperience(0, 1)
            .SetExperience(0, 2)
            .Destiny = ChooseDestiny()
            ' The DL generators spread the points left over after scoring (dPointsAvail).
            .SetScoring(RandomRange(40, 65), 2)
            .SetDefender(RandomRange(35, 65), 2)
            .SetBballIQ(RandomRange(40, 70), 2)
            lCreditsAvail = Int(RandomRange(400, 900) * (1 + RandomRange(0, iOverall) / 100))
            dPointsAvail = Math.Max(2, lCreditsAvail / 82 - (.GetScoring(2) - 30) / 70 * 30 + 4)
        End With

        Select Case iPos
            Case 1 : DLPGGenerator(p)
            Case 2 : DLSGGenerator(p)
            Case 3 : DLSFGenerator(p)
            Case 4 : DLPFGenerator(p)
            Case Else : DLCGenerator(p)
        End Select
        SetInitialDLRatings(p)

        With p
            .AttitudeC = 100
            .AttitudeO = 100
            .AttitudeT = 100
            .Motivation = 100
            .Endurance = 100
            .EnduranceMax = 100
            .SubOut = 85
            .JerseyNum = RandomRange(1, 55)
            For y = 1 To 7
                .SetContractYear(0, y)
                .SetOptionType(0, y)
            Next y
            .TeamID = iTeam
            .PlayerID = PlayerList.Count() + 1
            If Not bInitCreate Then .SetUniqueID(ChooseUnique(.GetFirstName, .GetLastName))
        End With
        PlayerList.Add(p)
        League.TotalPIDs += 1
        CurrentStatsList.Add(New clsStat With {.PlayerID = p.PlayerID})
        DLeagueStatsList.Add(New clsStat With {.PlayerID = p.PlayerID})
        PlayoffStatsList.Add(New clsStat With {.PlayerID = p.PlayerID})
        If iTeam > 0 Then
            TeamList.Item(iTeam).NumPlayers += 1
            TeamList.Item(iTeam).SetCurrentPlayers(p.PlayerID, TeamList.Item(iTeam).NumPlayers)
        End If
    End Sub

    ''' <summary>
    ''' The point guard of a draft class, as PGSelectGenerator builds one: a veteran source row at
    ''' position 1 within the credits gives the play style, handling, fouls drawn and discipline
    ''' follow the guard tables, and the points left over are spread on rebounds, blocks, steals
    ''' and (mostly) passing.
    ''' </summary>
    Public Sub PGGenerator(oRookie As clsRookie)
        Dim iShare(6) As Integer
        Dim iX As Integer

        iSourceChosen = 0
        bSourceOK = False
        For Each iRow In g_playercreationDB.loadDataListSQL("SELECT * FROM Players ORDER BY Credits Desc")
            If (lCreditsAvail >= iRow("Credits") Or (lCreditsAvail <= 300 And iRow("Credits") <= 300)) And iRow("Position") = 1 And (iRow("Age") >= 24 Or iRow("ProExperience") >= 4) Then
                If iSourceChosen = 0 OrElse RandomRange(1, 100) <= If(lCreditsAvail >= iRow("Credits"), 25, 10) Then
                    iSourceChosen = iRow("PlayerID")
                    bSourceOK = True
                End If
            End If
            If bSourceOK And iRow("Credits") * 1.2 < lCreditsAvail Then Exit For
        Next
        SetPlayStyle(oRookie, iSourceChosen)

        With oRookie
            .SetHandling(Band(66, 74, 73, 85, 84, 95), 2)
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(RandomRange(9, 15), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(RandomRange(7, 15), 2)
            ElseIf .GetScoring(2) >= 40 Then
                .SetDrawFoul(RandomRange(5, 13), 2)
            Else
                .SetDrawFoul(RandomRange(2, 10), 2)
            End If
            Select Case RandomRange(1, 100)
                Case Is <= 2 : .SetDiscipline(RandomRange(80, 100), 2)
                Case Is <= 10 : .SetDiscipline(RandomRange(70, 79), 2)
                Case Is <= 53 : .SetDiscipline(RandomRange(60, 69), 2)
                Case Is <= 83 : .SetDiscipline(RandomRange(50, 59), 2)
                Case Is <= 95 : .SetDiscipline(RandomRange(40, 49), 2)
                Case Else : .SetDiscipline(RandomRange(30, 39), 2)
            End Select

            dADJATT = (.GetScoring(2) - 20) / 4
            If .GetPrefDriveShot(1) > 0 And .GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1) > 0 Then
                dDrivePct = Int(.GetPrefDriveShot(1) / (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) * 100)
            Else
                dDrivePct = 0
            End If
            dADJFG = (.GetFG_RA(2) + .GetFG_ITP(2)) / 200 * (.GetLocPaint(1) + dDrivePct) + .GetFG_MID(2) / 100 * .GetLocMidrange(1) + .GetFG_COR(2) / 100 * .GetLocCorner(1) + .GetFG_ATB(2) / 100 * (.GetLocATB(1) - dDrivePct)
            If .GetHandling(2) >= 30 Then dTOPG = 3 - ((.GetHandling(2) - 29) / 70 * 4.5) Else dTOPG = 3
            If dTOPG < 0 Then dTOPG = 0.1
            dFTMiss = ((100 - .GetFT(2)) / 100) * (((.GetScoring(2) - 20) * 0.06) + (.GetDrawFoul(2) * 0.22))
            dFGMiss = (1 - (dADJFG / 100)) * dADJATT
            dPointsAvail = (lCreditsAvail / 82) - (((.GetScoring(2) - 30) / 70) * 30) + (dTOPG + dFTMiss + dFGMiss)
            If .GetDefender(2) > 80 Then dPointsAvail = dPointsAvail - 1.83

            iShare(1) = Band(19, 35, 35, 81, 82, 135)
            iShare(2) = Band(216, 240, 241, 345, 346, 428)
            iShare(3) = Band(0, 6, 7, 41, 39, 100)
            iShare(4) = Band(61, 83, 84, 150, 151, 222)
            iShare(5) = Band(297, 433, 434, 586, 587, 661)
            For iX = 1 To 5
                iShare(6) = iShare(6) + iShare(iX)
            Next iX
            For iX = 1 To 5
                iShare(iX) = Int(iShare(iX) / iShare(6) * 100)
            Next iX

            .SetOReb(Math.Min(60, Int(iShare(1) / 100 * dPointsAvail / 4.5 * 70 + 30)), 2)
            .SetDReb(Math.Min(65, Int(iShare(2) / 100 * dPointsAvail / 11 * 70 + 30)), 2)
            .SetBlock(Math.Min(40, Int(iShare(3) / 100 * dPointsAvail / 3.5 * 70 + 30)), 2)
            .SetSteal(Math.Min(100, Int(iShare(4) / 100 * dPointsAvail / 2.5 * 70 + 30)), 2)
            .SetPassing(Math.Min(100, Int(iShare(5) / 100 * dPointsAvail / 11 * 70 + 30)), 2)
        End With
    End Sub

    ''' <summary>
    ''' A value from the low band (15.9% of draws), the middle band (68.2%) or the high band.
    ''' </summary>
    Private Function Band(ByVal iLow1 As Integer, ByVal iHigh1 As Integer, ByVal iLow2 As Integer, ByVal iHigh2 As Integer, ByVal iLow3 As Integer, ByVal iHigh3 As Integer) As Integer
        Select Case RandomRange(1, 1000)
            Case Is <= 159 : Return RandomRange(iLow1, iHigh1)
            Case Is <= 841 : Return RandomRange(iLow2, iHigh2)
            Case Else : Return RandomRange(iLow3, iHigh3)
        End Select
    End Function

    ''' <summary>
    ''' Play style of a generated player (the Select generators) from source row iSourceChosen, as
    ''' CEuroGen sets it for its players.
    ''' </summary>
    Private Sub SetSelectPlayStyle(ByVal oPlayer As clsPlayer, ByVal iSourceChosen As Integer)
        Dim oGen As New CEuroGen
        oGen.SetPlayStyle(oPlayer, iSourceChosen)
    End Sub

End Class
