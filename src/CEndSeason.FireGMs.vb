' Runs the end-of-season review of every team's coaching staff and general manager, then writes
' the outcome back into the in-memory team, staff and player lists. For each team it first scores
' how far the team fell short of its owner's win goal and how far payroll runs over budget, then
' walks the four coach slots in order. The head coach's contract and a credit-per-win score decide
' whether he is fired, released or extended. Assistants' contracts are rolled and renewed or
' dropped. Pressure left over from this loop then feeds the general manager's FireRating, which
' removes him at 5 or more. Every change is logged as a clsTransaction in TransactionList, and
' head-coach moves for teams in the first branch are also inserted as MediaNews rows through
' g_gameDB.
Imports ElectricUI.Au.DataAccess

Partial Public Class CEndSeason

    ''' <summary>
    ''' Works directly on the shared TeamList, NonPlayerList and PlayerList, which are indexed by
    ''' their IDs, and on the class-level sTransaction string. It must run once per season rollover,
    ''' because every contract is shortened by one year on each call and every logged item is
    ''' stamped with League.SeasonID + 1.
    ''' </summary>
    Private Sub FireGMs()

        Dim j As Integer
        Dim intPayVar As Integer
        Dim x As Integer
        Dim i As Integer
        Dim z As Integer
        ' Working copy of the head coach's FireRating, raised or lowered by the credit-per-win
        ' score; a value of 4 or more ends his tenure.
        Dim intPay As Integer
        ' Set to 1 when the team met its owner's win goal, and later reused to hold the random
        ' roll that decides how much pressure reaches the general manager.
        Dim intPatience As Integer
        Dim strStory As String
        Dim intSalary As Integer
        ' Holds the coach's first contract-year value, read before the years are shifted, so it
        ' can serve as the base for any raise given on extension.
        Dim intFreeAgents As Integer
        ' Points (0 to 5) for how badly the team missed its owner's win goal; higher means the
        ' owner is less pleased.
        Dim intFA As Integer
        ' Declared Long because CalculatePlayerBudget's result is multiplied by the 0.9 to 1.2
        ' payroll factors below.
        Dim intBudget As Long
        ' Total pressure on the general manager, the sum of the win-goal and payroll points, less
        ' one when the head coach is fired.
        Dim intSecondary As Integer
        ' True when the credit score is high enough that the whole coaching staff, not just the
        ' head coach, is removed on a firing.
        Dim boolClearOut As Boolean
        Dim insertStoryNews As New clsTransaction
        ' Head coach ID saved before his slot can be cleared, so the MediaNews title and RefID can
        ' still name him afterwards.
        Dim intcID As Integer
        Dim arrParams As New List(Of insertParameterSQLite)
        ' Set to 1 or 2 by the two top credit bands; subtracted from the GM's FireRating when the
        ' head coach is also the GM.
        Dim fireFlag As Integer
        Dim maxTeamCount As Integer
        Dim newsStoryFired As String

        ' When IgnoreForeign is nonzero only team indexes 1 to 64 are visited, so teams 65 to 136
        ' get no review at all.
        If League.IgnoreForeign = 0 Then
            maxTeamCount = 136
        Else
            maxTeamCount = 64
        End If

        For i = 1 To maxTeamCount

            ' Teams up to League.NumTeams and every team above 64 get the full goal, payroll and
            ' GM review. Indexes 33 to 64 above NumTeams fall to the contract-only branch further
            ' down, and indexes between NumTeams and 33 are skipped.
            If i <= League.NumTeams Or i > 64 Then

                ' These flags are declared outside the loop, so they must be reset here or one
                ' team's scores would carry into the next team's review.
                boolClearOut = False
                intSecondary = 0
                intFA = 0
                intPayVar = 0
                fireFlag = 0
                intPatience = 0
                intSalary = 0

                ' WinPct is stored in thousandths, so dividing by 1000 gives a fraction: 450
                ' becomes 0.45. At OwnerWin 1 only a record under 0.12 draws a penalty point, and
                ' 0.5 or better counts as meeting the goal.
                If TeamList.Item(i).OwnerWin = 1 Then
                    If TeamList.Item(i).WinPct / 1000 < 0.12 Then
                        intFA = 1
                    ElseIf TeamList.Item(i).WinPct / 1000 >= 0.5 Then
                        intPatience = 1
                    End If
                ElseIf TeamList.Item(i).OwnerWin = 2 Then
                    ' OwnerWin 2 raises the penalty line to 0.25; a record from 0.25 up to 0.5
                    ' sets neither intFA nor intPatience.
                    If TeamList.Item(i).WinPct / 1000 < 0.25 Then
                        intFA = 1
                    ElseIf TeamList.Item(i).WinPct / 1000 >= 0.5 Then
                        intPatience = 1
                    End If
                ElseIf TeamList.Item(i).OwnerWin = 3 Then
                    ' OwnerWin 3 has two penalty tiers: 0.25 to under 0.4 gives 1 point, under
                    ' 0.25 gives 2. For example, a WinPct of 300 (0.3) scores 1.
                    If TeamList.Item(i).WinPct / 1000 < 0.4 And TeamList.Item(i).WinPct / 1000 >= 0.25 Then
                        intFA = 1
                    ElseIf TeamList.Item(i).WinPct / 1000 < 0.25 Then
                        intFA = 2
                    ElseIf TeamList.Item(i).WinPct / 1000 >= 0.5 Then
                        intPatience = 1
                    End If
                ElseIf TeamList.Item(i).OwnerWin = 4 Then

                    ' OwnerWin 4 judges by playoff seed first. Any seed above 0 meets the goal.
                    ' With seed 0 the points grow as the record falls: 1 at 0.4 or above, 2 from
                    ' 0.25, 3 from 0.12, and 4 below 0.12.
                    If TeamList.Item(i).PlayoffSeed = 0 And TeamList.Item(i).WinPct / 1000 >= 0.4 Then
                        intFA = 1
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And (TeamList.Item(i).WinPct / 1000 < 0.4 And TeamList.Item(i).WinPct / 1000 >= 0.25) Then
                        intFA = 2
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And (TeamList.Item(i).WinPct / 1000 < 0.25 And TeamList.Item(i).WinPct / 1000 >= 0.12) Then
                        intFA = 3
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And TeamList.Item(i).WinPct / 1000 < 0.12 Then
                        intFA = 4
                    ElseIf TeamList.Item(i).PlayoffSeed > 0 Then
                        intPatience = 1
                    End If

                ElseIf TeamList.Item(i).OwnerWin = 5 Then

                    ' OwnerWin 5 is the strictest. Seed 4 or lower with under 0.65 scores 1, seed
                    ' 0 scores 2 to 5 by record, and only seeds 1 to 3 with 0.65 or better meet
                    ' the goal. Other combinations, such as seed 2 with 0.6, set neither flag.
                    If TeamList.Item(i).PlayoffSeed > 3 And TeamList.Item(i).WinPct / 1000 < 0.65 Then
                        intFA = 1
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And (TeamList.Item(i).WinPct / 1000 < 0.65 And TeamList.Item(i).WinPct / 1000 >= 0.4) Then
                        intFA = 2
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And (TeamList.Item(i).WinPct / 1000 < 0.4 And TeamList.Item(i).WinPct / 1000 >= 0.25) Then
                        intFA = 3
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And (TeamList.Item(i).WinPct / 1000 < 0.25 And TeamList.Item(i).WinPct / 1000 >= 0.12) Then
                        intFA = 4
                    ElseIf TeamList.Item(i).PlayoffSeed = 0 And TeamList.Item(i).WinPct / 1000 < 0.12 Then
                        intFA = 5
                    ElseIf TeamList.Item(i).PlayoffSeed > 0 And TeamList.Item(i).PlayoffSeed <= 3 And TeamList.Item(i).WinPct / 1000 >= 0.65 Then
                        intPatience = 1
                    End If

                End If

                ' The budget is compared with the team's actual payroll to give intSalary (well
                ' under budget) or intPayVar (over budget).
                intBudget = CalculatePlayerBudget(TeamList.Item(i).TeamID)

                ' A payroll under 90% of budget marks the team as frugal, which later eases GM
                ' pressure. A payroll from 90% up to the budget itself sets no flag.
                If TeamList.Item(i).TeamSalary < intBudget * 0.9 Then
                    intSalary = 1
                ElseIf TeamList.Item(i).TeamSalary > intBudget Then

                    ' Overspend bands: under 5% over gives 1, under 10% gives 2, under 20% gives
                    ' 3, anything more gives 4. With a 1,000,000 budget and 1,150,000 payroll the
                    ' result is 3.
                    If TeamList.Item(i).TeamSalary < intBudget * 1.05 Then
                        intPayVar = 1
                    ElseIf TeamList.Item(i).TeamSalary < intBudget * 1.1 Then
                        intPayVar = 2
                    ElseIf TeamList.Item(i).TeamSalary < intBudget * 1.2 Then
                        intPayVar = 3
                    Else
                        intPayVar = 4
                    End If

                    ' Exceeding the luxury cap adds one more point, so intPayVar can reach 5. This
                    ' check only runs when payroll is already over budget.
                    If TeamList.Item(i).TeamSalary > League.LuxuryCap Then
                        intPayVar = intPayVar + 1
                    End If

                End If

                ' Example: an intFA of 1 plus an intPayVar of 4 gives 5 points of pressure on the
                ' GM before any coach firing.
                intSecondary = intFA + intPayVar

                ' Slot 1 is the head coach and slots 2 to 4 are assistants. The order matters,
                ' because a head coach cleared at x = 1 makes the assistants' extension check see
                ' an empty slot 1.
                For x = 1 To 4

                    If x = 1 Then

                        If (TeamList.Item(i).GetCoachID(x) > 0) Then

                            ' Human head coaches are skipped entirely: their contract is not
                            ' shortened and no story is written.
                            If Not NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).IsHuman Then

                                ' Read before the shift below, which overwrites year 1 with year
                                ' 2.
                                intFreeAgents = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(1)
                                intPay = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating

                                ' Shortens the contract by a year. The loop then moves each year
                                ' one slot forward (slot z takes slot z+1 for z = 1 to 6), leaving
                                ' slot 7 as it was.
                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears - 1
                                For z = 1 To 6
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(z + 1), z)
                                Next z

                                ' Averages the Credits of the players in depth-chart slots 1 to 7,
                                ' then spreads that average over the team's wins. Empty slots (ID
                                ' 0) add nothing but still count in the divisor of 7.
                                Dim TotalWinCredit As Integer = 0
                                For z = 1 To 7
                                    If TeamList.Item(i).GetDepthChart(z) > 0 Then
                                        TotalWinCredit += PlayerList.Item(TeamList.Item(i).GetDepthChart(z)).Credits
                                    End If
                                Next
                                ' Example: credits summing to 2800 give 400 here. With 10 wins the
                                ' next step gives 40. Zero wins skips the division, so the raw
                                ' average is used.
                                TotalWinCredit = Int(TotalWinCredit / 7)

                                If TeamList.Item(i).Wins > 0 Then
                                    TotalWinCredit = Int(CDbl(TotalWinCredit) / CDbl(TeamList.Item(i).Wins))
                                End If

                                ' Maps the per-win credit score onto the head coach's rating:
                                ' under 25 gives -2, under 30 gives -1, under 35 gives 0, under 40
                                ' gives +1, and under 45 gives +2 with fireFlag 1. Under 55 gives
                                ' +3, and 55 or more gives +4, both with fireFlag 2 and a full
                                ' staff clear-out.
                                If TotalWinCredit < 25 Then
                                    intPay = intPay - 2
                                ElseIf TotalWinCredit < 30 Then
                                    intPay = intPay - 1
                                ElseIf TotalWinCredit < 35 Then
                                    intPay = intPay
                                ElseIf TotalWinCredit < 40 Then
                                    intPay = intPay + 1
                                ElseIf TotalWinCredit < 45 Then
                                    intPay = intPay + 2
                                    fireFlag = 1
                                ElseIf TotalWinCredit < 55 Then
                                    intPay = intPay + 3
                                    fireFlag = 2
                                    boolClearOut = True
                                ElseIf TotalWinCredit >= 55 Then
                                    intPay = intPay + 4
                                    fireFlag = 2
                                    boolClearOut = True
                                End If


                                ' The stored FireRating never drops below 0, while intPay keeps
                                ' its negative value for the threshold test below.
                                If intPay < 0 Then
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating = 0
                                Else
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating = intPay
                                End If

                                ' Coach still has years left: the only possible outcome is a
                                ' firing, and only on AI-run teams.
                                If NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears > 0 Then

                                    ' A team counts as AI-run when no human owns it, or when the
                                    ' league is set to auto-manage.
                                    If Not TeamList.Item(i).HumanOwned Or League.AutoManage Then

                                        intcID = TeamList.Item(i).GetCoachID(1)

                                        ' A rating of 4 or more fires the head coach. Below that
                                        ' he simply keeps his remaining years.
                                        If intPay >= 4 Then

                                            ' The firing takes one point of pressure off the
                                            ' general manager.
                                            intSecondary = intSecondary - 1

                                            If boolClearOut = True Then

                                                strStory = "The " & TeamList.Item(i).GetTeamName & " have fired their entire coaching staff!"

                                                sTransaction = "The " & TeamList.Item(i).GetTeamName & " have fired their entire coaching staff!"

                                                ' Clear-out empties all four coach slots. Coaches in
                                                ' slots 2 to 4 are never reached again by the x
                                                ' loop, because their slots now read 0.
                                                For j = 1 To 4

                                                    If TeamList.Item(i).GetCoachID(j) > 0 Then

                                                        ' When the head coach is also the GM, his staff
                                                        ' record is kept so he stays with the team as GM;
                                                        ' only his coaching slot is emptied.
                                                        If Not (j = 1 And TeamList.Item(i).GetCoachID(1) = TeamList.Item(i).GMID And TeamList.Item(i).GMID > 0) Then

                                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(j)).TeamID = 0
                                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(j)).FireRating = 0
                                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(j)).ContractYears = 0
                                                            ' The -1 passed with this team's ID is applied to
                                                            ' the coach's per-team chances; its effect lives in
                                                            ' SetChancesLeft.
                                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(j)).SetChancesLeft(-1, TeamList.Item(i).TeamID)
                                                            For z = 1 To 7
                                                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(j)).SetContractYear(0, z)
                                                            Next

                                                        End If

                                                        ' The slot is emptied even for a GM-coach, so the GM
                                                        ' checks after the loop see no head coach.
                                                        TeamList.Item(i).SetCoachID(0, j)

                                                    End If
                                                Next

                                            Else

                                                ' Without a clear-out only the head coach goes, and
                                                ' the assistants stay for their own contract check
                                                ' at x = 2 to 4.
                                                strStory = "The " & TeamList.Item(i).GetTeamName & " have fired " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetLastName & " as their head coach!"

                                                ' sTransaction carries an HTML-style link with the
                                                ' nonplayerID for the transaction log, while
                                                ' strStory stays plain text for the news table.
                                                sTransaction = "The " & TeamList.Item(i).GetTeamName & " have fired <a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).GetLastName & "</a> as their head coach!"

                                                If Not (TeamList.Item(i).GetCoachID(1) = TeamList.Item(i).GMID And TeamList.Item(i).GMID > 0) Then

                                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).TeamID = 0
                                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = 0
                                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).ContractYears = 0
                                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).SetChancesLeft(-1, TeamList.Item(i).TeamID)
                                                    For z = 1 To 7
                                                        NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).SetContractYear(0, z)
                                                    Next

                                                End If

                                                TeamList.Item(i).SetCoachID(0, 1)

                                            End If

                                            ' Every rostered player's AttitudeC is reset to 100
                                            ' after a coaching change; GetCurrentPlayers(j) gives
                                            ' the player ID in roster position j.
                                            For j = 1 To TeamList.Item(i).NumPlayers
                                                PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).AttitudeC = 100
                                            Next

                                            ' The log entry is dated to the coming season
                                            ' (SeasonID + 1), since this runs at the rollover.
                                            insertStoryNews = New clsTransaction
                                            insertStoryNews.GameDate = League.GameDate
                                            insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                            insertStoryNews.Season = League.SeasonID + 1
                                            insertStoryNews.SetAction(sTransaction)
                                            TransactionList.Add(insertStoryNews)

                                            ' Builds the MediaNews row as named parameters for a
                                            ' prepared insert; StoryType 5 and StoryValue 2 are
                                            ' fixed for all coaching stories here.
                                            arrParams = New List(Of insertParameterSQLite)
                                            arrParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                            arrParams.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 5})
                                            ' Uses intcID, captured before the slot was cleared,
                                            ' because GetCoachID(1) now returns 0.
                                            arrParams.Add(New insertParameterSQLite With {.name = "@Title", .value = NonPlayerList.Item(intcID).GetFirstName & " " & NonPlayerList.Item(intcID).GetLastName & " - HC - " & TeamList.Item(i).GetTeamName})
                                            arrParams.Add(New insertParameterSQLite With {.name = "@Story", .value = strStory})
                                            arrParams.Add(New insertParameterSQLite With {.name = "@RefID", .value = NonPlayerList.Item(intcID).NonPlayerID})
                                            arrParams.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = TeamList.Item(i).TeamID})
                                            arrParams.Add(New insertParameterSQLite With {.name = "@SecondTeam", .value = TeamList.Item(i).TeamID})
                                            ' The League column is 1 for team IDs up to NumTeams
                                            ' or above 500, and 2 for IDs up to 64. Anything else
                                            ' is 3, and its division comes from GetEuroDivision
                                            ' instead of DivisionID.
                                            If TeamList.Item(i).TeamID <= League.NumTeams Or TeamList.Item(i).TeamID > 500 Then
                                                arrParams.Add(New insertParameterSQLite With {.name = "@League", .value = 1})
                                                arrParams.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(i).DivisionID})
                                            ElseIf TeamList.Item(i).TeamID <= 64 Then
                                                arrParams.Add(New insertParameterSQLite With {.name = "@League", .value = 2})
                                                arrParams.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(i).DivisionID})
                                            Else
                                                arrParams.Add(New insertParameterSQLite With {.name = "@League", .value = 3})
                                                arrParams.Add(New insertParameterSQLite With {.name = "@Division", .value = GetEuroDivision(TeamList.Item(i).TeamID)})
                                            End If
                                            arrParams.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 2})
                                            newsStoryFired = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                                            g_gameDB.preparedInsert(newsStoryFired, arrParams, Nothing)

                                        End If

                                    End If

                                Else

                                    ' Contract has run out (zero or fewer years left): the coach
                                    ' is either released or extended. In every case a MediaNews
                                    ' row is written after this If.
                                    intcID = TeamList.Item(i).GetCoachID(1)

                                    If Not TeamList.Item(i).HumanOwned Or League.AutoManage Then

                                        ' On AI-run teams the same rating threshold of 4 decides
                                        ' between release and extension.
                                        If intPay >= 4 Then

                                            strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has run out"

                                            sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has run out"

                                            ' A GM who is also the head coach keeps his team
                                            ' assignment. Only TeamID and FireRating are reset
                                            ' here; contract years and chances are left as they
                                            ' are.
                                            If Not (TeamList.Item(i).GetCoachID(x) = TeamList.Item(i).GMID And TeamList.Item(i).GMID > 0) Then
                                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).TeamID = 0
                                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating = 0
                                            End If
                                            TeamList.Item(i).SetCoachID(0, x)

                                            insertStoryNews = New clsTransaction
                                            insertStoryNews.GameDate = League.GameDate
                                            insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                            insertStoryNews.Season = League.SeasonID + 1
                                            insertStoryNews.SetAction(sTransaction)
                                            TransactionList.Add(insertStoryNews)

                                            For j = 1 To TeamList.Item(i).NumPlayers
                                                PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).AttitudeC = 100
                                            Next

                                        Else

                                            strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has been extended by the " & TeamList.Item(i).GetTeamName

                                            sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has been extended by the " & TeamList.Item(i).GetTeamName

                                            ' intPay is below 4 here, so FireRating is 0 to 3 and
                                            ' the new deal lasts 1 to 4 years. For example, a
                                            ' FireRating of 1 gives 3 years.
                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = 4 - NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating
                                            For z = 1 To NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears
                                                ' Each new year pays 110% of the old first year,
                                                ' truncated: 500,000 becomes 550,000.
                                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(Int(intFreeAgents * 1.1), z)
                                            Next z

                                            insertStoryNews = New clsTransaction
                                            insertStoryNews.GameDate = League.GameDate
                                            insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                            insertStoryNews.Season = League.SeasonID + 1
                                            insertStoryNews.SetAction(sTransaction)
                                            TransactionList.Add(insertStoryNews)

                                        End If

                                    Else

                                        ' On human-run teams an expired head-coach contract always
                                        ' ends, whatever the rating, since renewal is left to the
                                        ' human.
                                        strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has run out"

                                        sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has run out"

                                        If Not (TeamList.Item(i).GetCoachID(x) = TeamList.Item(i).GMID And TeamList.Item(i).GMID > 0) Then
                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).TeamID = 0
                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating = 0
                                        End If
                                        TeamList.Item(i).SetCoachID(0, x)

                                        insertStoryNews = New clsTransaction
                                        insertStoryNews.GameDate = League.GameDate
                                        insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                        insertStoryNews.Season = League.SeasonID + 1
                                        insertStoryNews.SetAction(sTransaction)
                                        TransactionList.Add(insertStoryNews)

                                        For j = 1 To TeamList.Item(i).NumPlayers
                                            PlayerList.Item(TeamList.Item(i).GetCurrentPlayers(j)).AttitudeC = 100
                                        Next

                                    End If

                                    ' This insert runs for release and extension alike. The title
                                    ' always names the head coach through intcID.
                                    arrParams = New List(Of insertParameterSQLite)
                                    arrParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                    arrParams.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 5})
                                    arrParams.Add(New insertParameterSQLite With {.name = "@Title", .value = NonPlayerList.Item(intcID).GetFirstName & " " & NonPlayerList.Item(intcID).GetLastName & " - HC - " & TeamList.Item(i).GetTeamName})
                                    arrParams.Add(New insertParameterSQLite With {.name = "@Story", .value = strStory})
                                    arrParams.Add(New insertParameterSQLite With {.name = "@RefID", .value = NonPlayerList.Item(intcID).NonPlayerID})
                                    arrParams.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = TeamList.Item(i).TeamID})
                                    arrParams.Add(New insertParameterSQLite With {.name = "@SecondTeam", .value = TeamList.Item(i).TeamID})
                                    If TeamList.Item(i).TeamID <= League.NumTeams Or TeamList.Item(i).TeamID > 500 Then
                                        arrParams.Add(New insertParameterSQLite With {.name = "@League", .value = 1})
                                        arrParams.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(i).DivisionID})
                                    ElseIf TeamList.Item(i).TeamID <= 64 Then
                                        arrParams.Add(New insertParameterSQLite With {.name = "@League", .value = 2})
                                        arrParams.Add(New insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(i).DivisionID})
                                    Else
                                        arrParams.Add(New insertParameterSQLite With {.name = "@League", .value = 3})
                                        arrParams.Add(New insertParameterSQLite With {.name = "@Division", .value = GetEuroDivision(TeamList.Item(i).TeamID)})
                                    End If
                                    arrParams.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 2})
                                    newsStoryFired = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, SecondTeam, League, Division, StoryValue) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @League, @Division, @StoryValue)"
                                    g_gameDB.preparedInsert(newsStoryFired, arrParams, Nothing)

                                End If

                            End If

                        End If

                    Else

                        ' Assistants in slots 2 to 4 are handled the same way for human and AI
                        ' staff. There is no rating or credit score, only contract expiry.
                        If (TeamList.Item(i).GetCoachID(x) > 0) Then

                            intFreeAgents = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(1)
                            ' Same decrement-and-shift as for the head coach, with slot 7 left
                            ' unchanged.
                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears - 1
                            For z = 1 To 6
                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(z + 1), z)
                            Next

                            ' Only a count of exactly 0 triggers renewal or release. Counts
                            ' already below 0 fall through without a story.
                            If NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = 0 Then

                                ' Renewal also requires a head coach in slot 1. An assistant whose
                                ' head coach was fired earlier in this same loop is therefore
                                ' released.
                                If (Not TeamList.Item(i).HumanOwned Or League.AutoManage) And TeamList.Item(i).GetCoachID(1) > 0 Then

                                    strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has been extended for one year"

                                    sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has been extended for one year"

                                    ' A one-year deal at 105% of the old first year, truncated:
                                    ' 200,000 becomes 210,000.
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(Int(intFreeAgents * 1.05), 1)
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = 1

                                Else

                                    strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has run out"

                                    sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has run out"

                                    ' Release only clears the assistant's TeamID and the slot; his
                                    ' FireRating and remaining contract fields are left as they
                                    ' are.
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).TeamID = 0
                                    TeamList.Item(i).SetCoachID(0, x)

                                End If

                                ' Both renewal and release are logged, but assistants never get a
                                ' MediaNews row.
                                insertStoryNews = New clsTransaction
                                insertStoryNews.GameDate = League.GameDate
                                insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                insertStoryNews.Season = League.SeasonID + 1
                                insertStoryNews.SetAction(sTransaction)
                                TransactionList.Add(insertStoryNews)

                            End If

                        End If

                    End If

                Next x

                ' A team that met its win goal and stayed under 90% of budget takes one point off
                ' its computer-run GM's rating.
                If intPatience = 1 And intSalary = 1 And TeamList.Item(i).GMID > 0 Then
                    If Not NonPlayerList.Item(TeamList.Item(i).GMID).IsHuman Then
                        NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating - 1
                    End If
                End If

                ' Runs only if the head-coach slot is still filled after the loop. When that coach
                ' is the computer-run GM, his rating drops by fireFlag (0, 1 or 2).
                If TeamList.Item(i).GetCoachID(1) > 0 Then
                    If Not NonPlayerList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman And TeamList.Item(i).GetCoachID(1) = TeamList.Item(i).GMID Then
                        NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating - fireFlag
                    End If
                End If


                If TeamList.Item(i).GMID > 0 Then
                    If Not NonPlayerList.Item(TeamList.Item(i).GMID).IsHuman Then

                        ' Pressure only adds to the rating when intSecondary is positive. A firing
                        ' that brought it to 0 or below leaves the rating alone.
                        If intSecondary > 0 Then
                            ' intPatience is reused here to hold a roll from RandomRange(1, 10);
                            ' its win-goal meaning has already been used above.
                            intPatience = RandomRange(1, 10)
                            ' OwnerPatience 1 to 5 sets how often the full pressure applies: a
                            ' roll under 10, or at most 8, 6, 4 or 2. Otherwise half is added. Any
                            ' other OwnerPatience value adds nothing.
                            If TeamList.Item(i).OwnerPatience = 1 Then
                                If intPatience < 10 Then
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + intSecondary
                                Else
                                    ' Half the pressure is truncated: 5 adds 2 and 1 adds 0.
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + Int(intSecondary * 0.5)
                                End If
                            ElseIf TeamList.Item(i).OwnerPatience = 2 Then
                                If intPatience <= 8 Then
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + intSecondary
                                Else
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + Int(intSecondary * 0.5)
                                End If
                            ElseIf TeamList.Item(i).OwnerPatience = 3 Then
                                If intPatience <= 6 Then
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + intSecondary
                                Else
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + Int(intSecondary * 0.5)
                                End If
                            ElseIf TeamList.Item(i).OwnerPatience = 4 Then
                                If intPatience <= 4 Then
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + intSecondary
                                Else
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + Int(intSecondary * 0.5)
                                End If
                            ElseIf TeamList.Item(i).OwnerPatience = 5 Then
                                If intPatience <= 2 Then
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + intSecondary
                                Else
                                    NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = NonPlayerList.Item(TeamList.Item(i).GMID).FireRating + Int(intSecondary * 0.5)
                                End If
                            End If
                        End If

                        ' A rating of 5 or more removes the GM. The rating can reach this through
                        ' this season's pressure or through ratings carried over from earlier
                        ' seasons.
                        If NonPlayerList.Item(TeamList.Item(i).GMID).FireRating >= 5 Then

                            ' A GM who is also the sitting head coach keeps his staff record so he
                            ' can remain as coach; only the team's GM link is cut below.
                            If Not (TeamList.Item(i).GMID = TeamList.Item(i).GetCoachID(1) And TeamList.Item(i).GetCoachID(1) > 0) Then
                                NonPlayerList.Item(TeamList.Item(i).GMID).TeamID = 0
                                NonPlayerList.Item(TeamList.Item(i).GMID).FireRating = 0
                                NonPlayerList.Item(TeamList.Item(i).GMID).SetChancesLeft(-1, TeamList.Item(i).TeamID)
                            End If

                            strStory = "The " & TeamList.Item(i).GetTeamName & " have fired their General Manager!"

                            ' The team loses its GM link in every case. HumanOwned and both
                            ' ManageDL flags are cleared, so the team is run by the computer from
                            ' here on.
                            TeamList.Item(i).GMID = 0
                            TeamList.Item(i).HumanOwned = False
                            TeamList.Item(i).ManageDLLineup = False
                            TeamList.Item(i).ManageDLRoster = False

                            ' The GM firing is logged with the plain-text strStory. No MediaNews
                            ' row is written for it.
                            insertStoryNews = New clsTransaction
                            insertStoryNews.GameDate = League.GameDate
                            insertStoryNews.TeamID = TeamList.Item(i).TeamID
                            insertStoryNews.Season = League.SeasonID + 1
                            insertStoryNews.SetAction(strStory)
                            TransactionList.Add(insertStoryNews)

                        End If

                    End If

                End If
            ElseIf i >= 33 And i <= 64 Then

                ' Contract-only review for indexes 33 to 64 that are above NumTeams: there is no
                ' win goal, payroll, credit score or GM step, and no MediaNews rows.
                For x = 1 To 4

                    If x = 1 Then

                        If (TeamList.Item(i).GetCoachID(x) > 0) Then

                            ' Human head coaches are skipped, and their contract is not shortened.
                            If Not NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).IsHuman Then
                                intFreeAgents = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(1)
                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears - 1
                                For z = 1 To 6
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(z + 1), z)
                                Next
                                ' Only a count of exactly 0 leads to renewal or release here.
                                If NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = 0 Then
                                    If Not TeamList.Item(i).HumanOwned Or League.AutoManage Then

                                        ' On AI-run teams a record at least 10 games below .500
                                        ' ends the deal. For example, 15 wins and 25 losses is a
                                        ' release, while 16 and 25 is a renewal.
                                        If TeamList.Item(i).Losses >= TeamList.Item(i).Wins + 10 Then

                                            strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has run out"

                                            sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has run out"

                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).TeamID = 0
                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating = 0
                                            TeamList.Item(i).SetCoachID(0, x)

                                            insertStoryNews = New clsTransaction
                                            insertStoryNews.GameDate = League.GameDate
                                            insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                            insertStoryNews.Season = League.SeasonID + 1
                                            insertStoryNews.SetAction(sTransaction)
                                            TransactionList.Add(insertStoryNews)

                                        Else

                                            strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has been extended by the " & TeamList.Item(i).GetTeamName

                                            sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has been extended by the " & TeamList.Item(i).GetTeamName

                                            ' The renewal length is random rather than
                                            ' rating-based, and each year pays 110% of the old
                                            ' first year, truncated.
                                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = RandomRange(1, 3)
                                            For z = 1 To NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears
                                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(Int(intFreeAgents * 1.1), z)
                                            Next

                                            insertStoryNews = New clsTransaction
                                            insertStoryNews.GameDate = League.GameDate
                                            insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                            insertStoryNews.Season = League.SeasonID + 1
                                            insertStoryNews.SetAction(sTransaction)
                                            TransactionList.Add(insertStoryNews)

                                        End If

                                    Else

                                        ' Human-run teams always let the expired head coach go.
                                        strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has run out"

                                        sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has run out"

                                        NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).TeamID = 0
                                        NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).FireRating = 0
                                        TeamList.Item(i).SetCoachID(0, x)

                                        insertStoryNews = New clsTransaction
                                        insertStoryNews.GameDate = League.GameDate
                                        insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                        insertStoryNews.Season = League.SeasonID + 1
                                        insertStoryNews.SetAction(sTransaction)
                                        TransactionList.Add(insertStoryNews)

                                    End If

                                End If
                            End If
                        End If
                    Else

                        ' Assistants follow the same rules as in the first branch: renewal needs a
                        ' head coach in slot 1, and otherwise the assistant is released. The only
                        ' difference is the wording of the renewal story.
                        If (TeamList.Item(i).GetCoachID(x) > 0) Then

                            intFreeAgents = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(1)
                            NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears - 1
                            For z = 1 To 6
                                NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetContractYear(z + 1), z)
                            Next
                            If NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = 0 Then
                                If (Not TeamList.Item(i).HumanOwned Or League.AutoManage) And TeamList.Item(i).GetCoachID(1) > 0 Then

                                    strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has been extended by the " & TeamList.Item(i).GetTeamName

                                    sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has been extended by the " & TeamList.Item(i).GetTeamName

                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).SetContractYear(Int(intFreeAgents * 1.05), 1)
                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).ContractYears = 1

                                Else

                                    strStory = NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s contract has run out"

                                    sTransaction = "<a nonplayerID=" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).GetLastName & "'s</a> contract has run out"

                                    NonPlayerList.Item(TeamList.Item(i).GetCoachID(x)).TeamID = 0
                                    TeamList.Item(i).SetCoachID(0, x)

                                End If

                                ' Both outcomes are logged as a transaction only.
                                insertStoryNews = New clsTransaction
                                insertStoryNews.GameDate = League.GameDate
                                insertStoryNews.TeamID = TeamList.Item(i).TeamID
                                insertStoryNews.Season = League.SeasonID + 1
                                insertStoryNews.SetAction(sTransaction)
                                TransactionList.Add(insertStoryNews)

                            End If

                        End If

                    End If

                Next x

            End If

        Next i

    End Sub

End Class
