' Runs the off-season calendar one stage at a time and has AI teams fill empty coaching posts.
' AdvanceClick branches on League.GameDate and calls the routine for that stage, then often calls
' AdvanceDate itself. AICoachOffers writes a coach offer into each vacant slot of the teams in
' range, then hands off to CoachDecisions. When no coach fits a slot, CreateCoach appends a new
' coach to NonPlayerList, and AICoachOffers reads NonPlayerList.Count right away to get that
' coach's ID. All routines share the global League, TeamList, NonPlayerList, UserLoaded and
' SkipStage state.
Imports System.Data.SQLite

Partial Module modProcesses
    Friend sTransaction As String
    ''' <summary>
    ''' Returns True only from branches that ran a stage's processing. Dates with no branch, or with
    ''' an empty branch (119, 353, 9, 12, 13), return False and leave the date unchanged. Some
    ''' processing branches advance the date here, and others (108, 2 to 8, 27 to 46, 106) leave it
    ''' for later.
    ''' </summary>
    Public Function AdvanceClick(ByVal webui As ElectricUI.WebUI) As Boolean
        Dim fEndOfSeason As New RALROLIX.CEndSeason
        Dim fEuroRookieGen As New RALROLIX.CEuroGen
        Dim fAllStar As New RALROLIX.CRosterSummerSetup
        Dim fDraft As New RALROLIX.CDlgDraft
        Dim lAdvanced As Boolean
        Dim iCounter, iCoach As Integer
        Dim bCoachCheck As Boolean
        Dim iNewOffer As Integer
        Dim bFound As Boolean
        Dim iTeamLoop As Integer
        Dim bOffer As Boolean
        Dim bGMSkip As Boolean
        Dim iGMTeamID As Integer

        lAdvanced = False
        ' Date 0 falls through with lAdvanced still False.
        If League.GameDate = 0 Then
            ' Skip Processing
        ElseIf League.GameDate = 107 Then
            'Make sure rosters are full
            Call FixRosters()

            ' AIDLAssign runs after FixRosters has filled the rosters, then the date moves on to
            ' 108.
            Call AIDLAssign()

            AdvanceDate(1)
            lAdvanced = True
        ElseIf League.GameDate = 108 Then
            'SELECT ROSTERS (WORKOUTS HAPPEN FIRST IN THE OFF SEASONS)
            bGMSkip = False
            ' Teams 1 to 32 defer to their own ManageDLLineup setting (managing the affiliate), and
            ' teams above 64 always skip. A user on teams 33 to 64 leaves bGMSkip False.
            If UserLoaded > 0 Then
                ' A user with TeamID 0 keeps bGMSkip False, so the draft dialog is not started.
                If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                    If NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
                        bGMSkip = True
                        iGMTeamID = NonPlayerList.Item(UserLoaded).TeamID
                        If TeamList.Item(iGMTeamID).ManageDLLineup = True And League.AutoOffseason = False Then
                            bGMSkip = False
                        End If
                    ElseIf NonPlayerList.Item(UserLoaded).TeamID > 64 Then
                        bGMSkip = True
                    End If
                End If
            End If
            ' This branch starts the draft dialog and reports the stage as handled, but it does
            ' not call AdvanceDate.
            If bGMSkip = True Then
                fDraft.Initialize()
                lAdvanced = True
            End If
        ElseIf League.GameDate = 119 Then
            'PRE-MARKET & RESIGN PHASES
        ElseIf League.GameDate = 353 Then
            'SIGN FREE AGENTS
        ElseIf League.GameDate = 363 Then
            'AI OFFER SHEETS
            fEndOfSeason.Initialize() : AdvanceDate(1) : lAdvanced = True
        ElseIf League.GameDate = 364 Then
            'CHANGE OWNER, STAFF, ETC
            Call OwnerChange()

            AdvanceDate(1)
            lAdvanced = True
        ElseIf League.GameDate = 365 Then
            'END OF SEASON
            'AI APPLY FOR FO POSITIONS
            Call AIFrontOfficeMoves()

            ' SeasonID is raised before demands, contracts and owner plans are set, so any of
            ' those calls that read League.SeasonID see the new season.
            League.SeasonID = League.SeasonID + 1

            'Set contract demands for everyone
            fEndOfSeason.SetNewDemands()

            'Update contract status
            fEndOfSeason.UpdateContracts()

            'Owners set plans
            fEndOfSeason.SetOwnerPlans()

            'Euro Rookies
            If League.IgnoreForeign = False Then
                ' The loop variable takes the values 65 to 136, the same upper range used as team
                ' numbers in AICoachOffers. It is skipped entirely when foreign players are
                ' ignored.
                For iCoach = 65 To 136
                    fEuroRookieGen.MakeEuroRookies(iCoach)
                Next iCoach
            End If

            AdvanceDate(1)

            lAdvanced = True
        ElseIf League.GameDate = 1 Then
            'NEW ROUND
            AdvanceDate(1)
            lAdvanced = True
        ElseIf League.GameDate >= 2 And League.GameDate <= 7 Then
            'TAKE AI OFFERS
            'DECIDE AI OFFER SHEETS
            'SET AI MAJOR MOVES
            If UserLoaded > 0 And SkipStage = False Then
                'SKIP
            Else
                'PROCESS
                Call AICoachOffers()

                ' The AI processes stages 2 to 7 only when no user is loaded or SkipStage is True.
                ' The date is not advanced here.
                lAdvanced = True
            End If
        ElseIf League.GameDate = 8 Then
            'WORKOUTS
            If UserLoaded > 0 And SkipStage = False Then
                'Skip
            Else
                'PROCESS
                Call WorkoutPlayers(True)

                lAdvanced = True
            End If
        ElseIf League.GameDate = 9 Then
            'PLAYER RETIREMENT PROCESSING
        ElseIf League.GameDate = 11 Then
            'ROOKIE AND CONTRACT OPTIONS ARE EXERCIED OR ALLOWED TO EXPIRE
            Call ContractDecisions()

            ' Options are settled first, and then the date moves to 12.
            AdvanceDate(1)
            lAdvanced = True
        ElseIf League.GameDate = 12 Then
            'D-LEAGUE CALL UPS ARE DROPPED

        ElseIf League.GameDate = 13 Then
            'TAKE AI OFFERS
            'DECIDE AI OFFER SHEETS
            'SET AI MAJOR MOVES
        ElseIf League.GameDate >= 27 And League.GameDate <= 46 Then
            'FREE AGENCY
            If UserLoaded > 0 And SkipStage = False Then
                'Skip
            Else
                'PROCESS
                Call AIFAOffers(False)

                lAdvanced = True
            End If

        ElseIf League.GameDate = 103 Then
            'ROOKIE OPTIONS ARE DECIDED, PHASE II STARTS


            'Process team options here
            Call RookieOptionDecisions()

            ' This stage advances by 3, where the other stages advance by 1.
            AdvanceDate(3)
            lAdvanced = True

        ElseIf League.GameDate = 106 Then
            'RUN TRADING CONFERENCES FOR NON-USER TEAMS
            If UserLoaded <= 0 Then
                ' Trading conferences run here only when no user is loaded. Otherwise the function
                ' returns False.
                Call RunTC(False)
                lAdvanced = True
            End If

        End If

        Return lAdvanced
    End Function
    ''' <summary>
    ''' Team order matters. A coach already offered by an earlier team can block a later team's
    ''' lower package for that coach in the same pass.
    ''' </summary>
    Public Sub AICoachOffers()
        Dim iCounter As Integer
        Dim fTeam As Integer
        Dim fPlayer As Integer
        Dim fCheck As Integer
        Dim fNewOffer As Integer
        Dim fFound As Boolean
        Dim fTeamLoop As Integer
        Dim bOffer As Boolean
        Dim iOldPat As Integer
        Dim iYears As Integer
        Dim iNewSpend As Integer
        Dim iCoach As Integer
        Dim iAmount As Integer
        Dim iOfferAmount As Integer
        Dim bHuman As Boolean
        Dim iFirstTeam As Integer
        Dim iLastTeam As Integer

        ' On dates 1 to 5 every team may offer. On dates 6 and 7 only teams 33 to 64 may offer, or
        ' teams 33 to 136 when foreign play is on.
        If League.GameDate <= 5 Then
            iFirstTeam = 1
            iLastTeam = League.NumTeams
        Else
            ' ONLY EURO TEAMS CAN OFFER TO FOREIGNERS
            iFirstTeam = 33
            If League.IgnoreForeign = False Then
                iLastTeam = 136
            Else
                iLastTeam = 64
            End If
        End If

        For iCounter = iFirstTeam To iLastTeam
            ' A team with GMID 0 has no GM and is treated as non-human.
            If TeamList.Item(iCounter).GMID > 0 Then
                bHuman = NonPlayerList.Item(TeamList.Item(iCounter).GMID).IsHuman
            Else
                bHuman = False
            End If
            For iCoach = 1 To 4
                ' Only vacant slots (coach ID 0) are filled. Human teams are included only when
                ' AutoOffseason is on.
                If (bHuman = False Or League.AutoOffseason = True) And TeamList.Item(iCounter).GetCoachID(iCoach) = 0 Then
                    iAmount = CalcCoachMaxPay(iCounter, TeamList.Item(iCounter).OwnerSpend, iCoach)

                    ' Patience 4 and 5 both give 5 years. Any other patience leaves iYears at its
                    ' last value, which is 0 before the first assignment.
                    If TeamList.Item(iCounter).OwnerPatience = 1 Then
                        iYears = 2
                    ElseIf TeamList.Item(iCounter).OwnerPatience = 2 Then
                        iYears = 3
                    ElseIf TeamList.Item(iCounter).OwnerPatience = 3 Then
                        iYears = 4
                    ElseIf TeamList.Item(iCounter).OwnerPatience = 4 Then
                        iYears = 5
                    ElseIf TeamList.Item(iCounter).OwnerPatience = 5 Then
                        iYears = 5
                    End If

                    ' Both trackers reset for each slot, so the best candidate is chosen per team
                    ' and per slot.
                    fNewOffer = 0
                    iOfferAmount = 0
                    For fCheck = 1 To NonPlayerList.Count
                        If CheckCoach(fCheck, iCoach, TeamList.Item(iCounter).TeamID) Then 'Is A Coach, Is Not On Roster
                            ' The randomized ask is the minimum plus 10% to 99% of the gap to the
                            ' current demand, truncated, plus 1. For example, minimum 100000,
                            ' demand 200000 and Rnd 0.5 give 0.55, so the ask is 155000 + 1 =
                            ' 155001.
                            iNewSpend = Int(NonPlayerList.Item(fCheck).GetMinimumAccepting(iCounter) + (NonPlayerList.Item(fCheck).GetCurrentDemand(iCounter) - NonPlayerList.Item(fCheck).GetMinimumAccepting(iCounter)) * ((Int(Rnd() * 90) + 10) / 100)) + 1
                            ' And binds tighter than Or here. A candidate over budget still
                            ' qualifies on dates after 5 if it has CoachLevel 4 and zero
                            ' experience in the tier that matches the team (index 1 for TeamID up
                            ' to 64, index 3 above).
                            If iNewSpend <= iAmount Or League.GameDate > 5 And (NonPlayerList.Item(fCheck).GetExperience(1) = 0 And TeamList.Item(iCounter).TeamID <= 64 Or NonPlayerList.Item(fCheck).GetExperience(3) = 0 And TeamList.Item(iCounter).TeamID > 64) And NonPlayerList.Item(fCheck).CoachLevel = 4 Then
                                ' Foreign coaches only want major league offers
                                If iNewSpend > iOfferAmount Then
                                    bOffer = True
                                    ' Any other team in range already offering this coach wins if
                                    ' its package is at least ours. A package is salary plus
                                    ' WinPct × 500 × years, so a 0.6 win percentage over 3 years
                                    ' adds 900.
                                    For fTeamLoop = iFirstTeam To iLastTeam
                                        If TeamList.Item(fTeamLoop).TeamID <> TeamList.Item(iCounter).TeamID Then
                                            If TeamList.Item(fTeamLoop).GetCoachOffering(iCoach) = NonPlayerList.Item(fCheck).NonPlayerID Then
                                                ' See if player is taking 2nd offer for leverage
                                                If Math.Min(iNewSpend, iAmount) + (((TeamList.Item(iCounter).WinPct * 500000 / 1000) * iYears)) <= TeamList.Item(fTeamLoop).GetCoachOfferSalary(iCoach) + (((TeamList.Item(fTeamLoop).WinPct * 500000 / 1000) * TeamList.Item(fTeamLoop).GetCoachOfferYears(iCoach))) Then
                                                    bOffer = False
                                                End If
                                            End If
                                        End If
                                    Next fTeamLoop
                                    ' The recorded amount is the ask capped at budget. Once
                                    ' capped, a later candidate needs an ask above iAmount to
                                    ' replace this one.
                                    If bOffer = True Then
                                        If iNewSpend <= iAmount Then
                                            iOfferAmount = iNewSpend
                                        Else
                                            iOfferAmount = iAmount
                                        End If
                                        fNewOffer = NonPlayerList.Item(fCheck).NonPlayerID
                                    End If
                                End If
                            End If
                        End If
                    Next fCheck

                    If fNewOffer > 0 Then
                        TeamList.Item(iCounter).SetCoachOffering(fNewOffer, iCoach)
                        ' Offers below 50000 are raised to 50000.
                        If iOfferAmount < 50000 Then
                            TeamList.Item(iCounter).SetCoachOfferSalary(50000, iCoach)
                        Else
                            TeamList.Item(iCounter).SetCoachOfferSalary(iOfferAmount, iCoach)
                        End If
                        TeamList.Item(iCounter).SetCoachOfferYears(iYears, iCoach)
                    Else
                        ' The generated coach is the last item added, so NonPlayerList.Count is
                        ' its ID. iOfferAmount is still 0 on this path, so the salary is always
                        ' the 50000 floor.
                        Call CreateCoach(iCoach)
                        fNewOffer = NonPlayerList.Count
                        TeamList.Item(iCounter).SetCoachOffering(fNewOffer, iCoach)
                        If iOfferAmount < 50000 Then
                            TeamList.Item(iCounter).SetCoachOfferSalary(50000, iCoach)
                        Else
                            TeamList.Item(iCounter).SetCoachOfferSalary(iOfferAmount, iCoach)
                        End If
                        TeamList.Item(iCounter).SetCoachOfferYears(iYears, iCoach)
                    End If
                End If

            Next iCoach
        Next iCounter

        ' Coaches respond only after every team's offers have been recorded.
        Call CoachDecisions()
    End Sub
    ''' <summary>
    ''' Builds a free-agent coach at the given level with random traits, then appends it to
    ''' NonPlayerList. Callers rely on it being the last item.
    ''' </summary>
    Private Sub CreateCoach(ByVal iLevel As Integer)
        Dim tmpSQL As String
        Dim tmpName As String
        Dim tmpID As Integer
        Dim tmpSalary As Integer

        'only create players in free space on player lists
        Dim TempPlayerItem As New clsNonPlayer
        Dim mGen As Integer

        TempPlayerItem = New clsNonPlayer

        ' The counter is bumped first, so the new value becomes this coach's UniqueNPID.
        League.TotalOIDs = League.TotalOIDs + 1
        With TempPlayerItem
            ' Age ranges from 30 to 49.
            .Age = Int(Rnd() * 20) + 30
            .Attitude = 100
            .CoachLevel = iLevel
            .ContractYears = 0
            .Country = 1                'USA
            .CrashDefReb = Int(Rnd() * 8) + 2
            .CrashOffReb = Int(Rnd() * 8) + 2
            .DefIntesity = Int(Rnd() * 10) + 1
            .Destiny = ChooseDestiny()
            .FireRating = 0
            .FullCtD = Int(Rnd() * 5) + 1
            .GMExperience = 0
            .GMPlayoffs = 0
            .GMTitles = 0
            .GMWinSeasons = 0
            .Greed = 5
            ' About 2 in 100 draws give gender 1.
            mGen = RandomRange(1, 100)
            If mGen <= 2 Then
                .Gender = 1
            Else
                .Gender = 0
            End If
            .IsCoach = True
            .IsGM = False
            .IsHuman = False
            ' The ID is set before the Add, so it equals the list count after the append.
            .NonPlayerID = NonPlayerList.Count + 1
            .OffPace = Int(Rnd() * 8) + 2
            ' Destiny picks the personality band. Destinies outside the listed values get 8 to 10.
            If .Destiny = 10 Or .Destiny = 15 Then
                .Personality = RandomRange(1, 2)
            ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
                .Personality = RandomRange(2, 4)
            ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
                .Personality = RandomRange(4, 7)
            ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
                .Personality = RandomRange(6, 8)
            Else
                .Personality = RandomRange(8, 10)
            End If
            .PlayerPref = Int(Rnd() * 8) + 2
            .Rotation = Int(Rnd() * 8) + 2
            ' Per-team demand fields are zeroed for all 136 team slots, so a new coach starts with
            ' no demands toward any team.
            For mGen = 1 To 136
                .SetChancesLeft(0, mGen)
                .SetCurrentDemand(0, mGen)
                .SetMinimumAccepting(0, mGen)
                .SetYearsDemand(0, mGen)
                .SetMinimumYears(0, mGen)
            Next mGen
            For mGen = 1 To 7
                .SetContractYear(0, mGen)
            Next mGen
            For mGen = 1 To 3
                .SetExperience(0, mGen)
                .SetWins(0, mGen)
                .SetLosses(0, mGen)
                .SetPlayoffs(0, mGen)
                .SetTitles(0, mGen)
            Next mGen
            ' Index 2 ratings range from 40 to 99. The index 1 ratings below are 60% of those,
            ' truncated, so 80 becomes 48.
            .SetEvalOff(Int(Rnd() * 60) + 40, 2)
            .SetEvalDef(Int(Rnd() * 60) + 40, 2)
            .SetEvalPot(Int(Rnd() * 60) + 40, 2)
            .SetDevPlayer(Int(Rnd() * 60) + 40, 2)
            .SetStrategy(Int(Rnd() * 60) + 40, 2)
            .SetEvalOff(Int(.GetEvalOff(2) * 0.6), 1)
            .SetEvalDef(Int(.GetEvalDef(2) * 0.6), 1)
            .SetEvalPot(Int(.GetEvalPot(2) * 0.6), 1)
            .SetDevPlayer(Int(.GetDevPlayer(2) * 0.6), 1)
            .SetStrategy(Int(.GetStrategy(2) * 0.6), 1)
            tmpName = GetFirstName(True, "US", .Gender)
            .SetFirstName(tmpName)
            tmpName = GetLastName(True, "US")
            .SetLastName(tmpName)
            ' Male photos and styles are numbered from 1, and female ones from 1000 up to 999 plus
            ' the female count.
            If .Gender = 0 Then
                mGen = RandomRange(1, CoachEnd_M)
                .SetNonPlayerPhoto(CStr(mGen) & ".png")
                mGen = RandomRange(1, ClothesEnd_M)
                .CoachStyle = mGen
            Else
                mGen = RandomRange(1000, 999 + CoachEnd_F)
                .SetNonPlayerPhoto(CStr(mGen) & ".png")
                mGen = RandomRange(1000, 999 + ClothesEnd_F)
                .CoachStyle = mGen
            End If
            .SetNPPassword("password")
            .TeamID = 0
            .UniqueNPID = League.TotalOIDs
            .ZoneD = Int(Rnd() * 5) + 1
        End With

        ' Appending here is what lets AICoachOffers use NonPlayerList.Count as the new coach's ID.
        NonPlayerList.Add(TempPlayerItem)
    End Sub
End Module
