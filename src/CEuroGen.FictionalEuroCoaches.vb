' Fills the league's European side with generated staff: a general manager and up to four coaches
' for each team indexed 65 to 136 that still has an empty slot, then 48 general managers and 130
' coaches who have no team. Each person is a new clsNonPlayer whose ID is the NonPlayerList count
' plus one. For team staff, the team's GMID or coach slot is written before the object is added to
' the list. Ratings start at 20 each and grow from a GetPoints budget, first through one random
' lump and then through a randomized percentage split held near 95. A second rating slot is then
' derived from the first by a small random uplift. Every addition also raises League.TotalOIDs by
' one, and only team staff get a salary over their contract years.
Partial Public Class CEuroGen

 ''' <summary>
 ''' Works only through shared state in ModGlobals (TeamList, NonPlayerList, League, g_defaultDB)
 ''' and the class's GetPoints, and returns nothing. The team passes need TeamList items 65 to 136
 ''' with Overall, Country and TeamID already set. The Countries table must hold a row for every
 ''' country ID used, because row (0) of each lookup is read without a check.
 ''' </summary>
 Sub FictionalEuroCoaches(bInitCreate As Boolean)

  Dim teamCounter As Integer
  Dim levelCounter As Integer
  Dim statCounter As Integer
  Dim pointsCounter As Integer
  Dim tempCoach As New clsNonPlayer
  Dim tempID As Integer
  Dim tempRandom As Integer
  Dim addChance As Integer
  ' Percentage shares of the leftover budget, indexed 1 to 5 as Strategy, EvalOff, EvalDef,
  ' DevPlayer and EvalPot; slot 0 is not read. The shares are reset before each split so values
  ' from the previous person do not carry over.
  Dim tempArray(5) As Integer

  Dim tmpCountries = New List(Of Dictionary(Of String, Object))

  ' Country ID for staff without a team: set from the running count for general managers and from
  ' a weighted roll for coaches.
  Dim tempDB As Integer
  ' Yearly salary. It is declared Integer, so each Double term added to it is converted back to
  ' Integer at every step.
  Dim tempLong As Integer

  Dim tempStr As String


  ' Team items 65 through 136 (72 teams) are staffed here, with at most one GM and four coaches
  ' per team.
  teamCounter = 65
  Do Until teamCounter > 136
   ' One contract length of 1 to 4 years is drawn per team. The GM and every coach created for
   ' that team in this pass share it, so their contracts all end together.
   tempRandom = ModGlobals.RandomRange(1, 4)
   levelCounter = 1
   ' With levelCounter starting at 1, this loop runs exactly once. The value 1 also picks the 0 to
   ' 10 percent uplift branch for the GM's second rating slot further down.
   Do Until levelCounter > 1
    ' Only an empty GM slot (GMID 0) is filled. Running this on a partly staffed league keeps
    ' existing GMs and adds only the missing ones.
    If ModGlobals.TeamList.Item(teamCounter).GMID = 0 Then
     ' The budget comes from the team's Overall, with 1 passed as the level argument for the GM.
     pointsCounter = GetPoints(ModGlobals.TeamList.Item(teamCounter).Overall, levelCounter)
     ' The new ID equals the list length after the Add at the end of this block. The team's GMID
     ' is set now, before the object is in the list, so nothing in between may add to
     ' NonPlayerList or the ID would point at someone else.
     tempID = ModGlobals.NonPlayerList.Count + 1
     ModGlobals.TeamList.Item(teamCounter).GMID = tempID
     tempCoach = New clsNonPlayer
     With tempCoach
      ' Team GMs get an age from RandomRange(35, 65); the coach block below uses 30 as the lower
      ' bound.
      .Age = ModGlobals.RandomRange(35, 65)
      .Attitude = 100
      ' GMs are given coach level 4 even though the flags below mark them as GM and not coach.
      .CoachLevel = 4
      .ContractYears = tempRandom
      .Country = ModGlobals.TeamList.Item(teamCounter).Country
      .CrashDefReb = ModGlobals.RandomRange(2, 9)
      .CrashOffReb = ModGlobals.RandomRange(2, 9)
      .DefIntesity = ModGlobals.RandomRange(1, 10)
      ' Destiny is drawn before Personality because the Personality range is chosen from it a few
      ' lines down.
      .Destiny = ModGlobals.ChooseDestiny
      ' Fire rating and the GM career counters start at zero for a newly made person.
      .FireRating = 0
      .FullCtD = ModGlobals.RandomRange(1, 6)
      .GMPlayoffs = 0
      .GMTitles = 0
      .GMWinSeasons = 0
      .Greed = ModGlobals.RandomRange(2, 9)
      addChance = ModGlobals.RandomRange(1, 100)
      ' GM flags: IsGM is set, IsCoach is cleared, and the person is not human-controlled.
      .IsCoach = False
      .IsGM = True
      .IsHuman = False
      .NonPlayerID = tempID
      .OffPace = ModGlobals.RandomRange(2, 9)
      ' Destiny picks the Personality range: 10 or 15 gives 1 to 2; 1, 7 or 16 gives 2 to 4; 2, 6,
      ' 8, 9, 12, 13 or 14 gives 4 to 7; 4, 5 or 11 gives 6 to 8; any other value gives 8 to 10.
      ' The ranges share end values, so a Personality of 4, for example, can come from two groups.
      If .Destiny = 10 Or .Destiny = 15 Then
       .Personality = ModGlobals.RandomRange(1, 2)
      ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
       .Personality = ModGlobals.RandomRange(2, 4)
      ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
       .Personality = ModGlobals.RandomRange(4, 7)
      ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
       .Personality = ModGlobals.RandomRange(6, 8)
      Else
       .Personality = ModGlobals.RandomRange(8, 10)
      End If
      .PlayerPref = ModGlobals.RandomRange(2, 9)
      .Rotation = ModGlobals.RandomRange(2, 9)
      ' TeamID links the person back to the team whose GMID was just set.
      .TeamID = ModGlobals.TeamList.Item(teamCounter).TeamID
      ' UniqueNPID starts equal to NonPlayerID.
      .UniqueNPID = .NonPlayerID
      .ZoneD = ModGlobals.RandomRange(2, 9)
      ' Looks up the country's name by ID, and the Country column of the first row feeds both name
      ' generators. If no row matches, reading row (0) raises an error and the routine stops here.
      tempStr = CStr(CType(ModGlobals.g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & .Country), List(Of Dictionary(Of String, Object)))(0).Item("Country"))
      .SetFirstName(ModGlobals.GetFirstName(False, tempStr, 0))
      .SetLastName(ModGlobals.GetLastName(False, tempStr))
      ' All five slot-one ratings start at 20, which together use 100 points of the budget; that
      ' is why 100 is subtracted just below.
      .SetEvalDef(20)
      .SetDevPlayer(20)
      .SetEvalOff(20)
      .SetStrategy(20)
      .SetEvalPot(20)
      ' What remains is the budget still to spend. If GetPoints returned less than 100, it is
      ' negative from here on.
      pointsCounter = pointsCounter - 100
      ' A roll of 1 to 100 picks one first-stage spend in 5-point bands: 1-5 splits evenly, 6-10
      ' goes to EvalDef, 11-15 to DevPlayer, 16-20 to EvalOff, 21-25 to Strategy, 26-30 to
      ' EvalPot, and 31-100 gives a flat raise to all five.
      addChance = ModGlobals.RandomRange(1, 100)
      ' Even split: each rating gets the floor of 20 percent of the budget, and the budget is then
      ' set to zero, so the truncated remainder is dropped. For example, 203 points give 40 each
      ' and the last 3 are lost.
      If addChance <= 5 Then
       .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.2))
       .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.2))
       .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.2))
       .SetStrategy(.GetStrategy + Int(pointsCounter * 0.2))
       .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.2))
       pointsCounter = 0
      ElseIf addChance <= 10 Then
       ' One rating takes at most 40 points. For example, 55 points give +40 and leave 15 for the
       ' split, while 30 points give all 30 and leave nothing.
       If pointsCounter >= 40 Then
        .SetEvalDef(.GetEvalDef + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetEvalDef(.GetEvalDef + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 15 Then
       If pointsCounter >= 40 Then
        .SetDevPlayer(.GetDevPlayer + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetDevPlayer(.GetDevPlayer + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 20 Then
       If pointsCounter >= 40 Then
        .SetEvalOff(.GetEvalOff + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetEvalOff(.GetEvalOff + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 25 Then
       If pointsCounter >= 40 Then
        .SetStrategy(.GetStrategy + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetStrategy(.GetStrategy + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 30 Then
       If pointsCounter >= 40 Then
        .SetEvalPot(.GetEvalPot + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetEvalPot(.GetEvalPot + pointsCounter)
        pointsCounter = 0
       End If
      Else
       ' With 50 or more points, every rating gains 10 and 50 points are spent.
       If pointsCounter >= 50 Then
        .SetEvalDef(.GetEvalDef + 10)
        .SetDevPlayer(.GetDevPlayer + 10)
        .SetEvalOff(.GetEvalOff + 10)
        .SetStrategy(.GetStrategy + 10)
        .SetEvalPot(.GetEvalPot + 10)
        pointsCounter = pointsCounter - 50
       Else
        ' With under 50 points, each rating gains a floored tenth and only a floored half of the
        ' budget is kept. For example, 37 gives +3 each and leaves 18. Int floors negatives, so
        ' -37 gives -4 each and leaves -19.
        .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.1))
        .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.1))
        .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.1))
        .SetStrategy(.GetStrategy + Int(pointsCounter * 0.1))
        .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.1))
        pointsCounter = Int(pointsCounter * 0.5)
       End If
      End If
      ' The split runs for any remainder of zero or more; at zero it adds nothing. Only a negative
      ' remainder from the under-50 flat-raise case skips it.
      If pointsCounter >= 0 Then
       statCounter = 1
       Do Until statCounter > 5
        tempArray(statCounter) = 0
        statCounter += 1
       Loop
       ' Strategy takes the first share, 15 to 45 percent. If that share would push Strategy past
       ' 95, it is cut to what reaches about 95. For example, Strategy 80 with 150 points and a
       ' roll of 30 would give 80+45=125, so the share becomes Int(15/150*100)=10.
       addChance = ModGlobals.RandomRange(15, 45)
       If .GetStrategy + Int((addChance / 100) * pointsCounter) <= 95 Then
        tempArray(1) = addChance
       Else
        tempArray(1) = Int(((95 - .GetStrategy) / pointsCounter) * 100)
       End If
       ' A coin flip decides whether EvalOff or EvalDef draws its share first. The first of the
       ' two may take up to 80 minus the Strategy share.
       addChance = ModGlobals.RandomRange(1, 100)
       If addChance <= 50 Then
        ' The upper bounds hold back 20 and then 10 percent so the later ratings keep room. For
        ' example, a Strategy share of 30 lets EvalOff draw 1 to 50, and with EvalOff at 25
        ' EvalDef draws 1 to 35.
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
        If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(2) = addChance
        Else
         ' Same 95 limit as for Strategy, worked out from the share that was drawn.
         tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
        End If
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - 10)
        If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(3) = addChance
        Else
         tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
        End If
       Else
        ' Mirror order: EvalDef draws with the 20 reserve and EvalOff afterwards with the 10
        ' reserve.
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
        If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(3) = addChance
        Else
         tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
        End If
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(3) - 10)
        If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(2) = addChance
        Else
         tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
        End If
       End If
       ' DevPlayer draws from what is left minus a 10 reserve. For example, shares of 30, 25 and
       ' 20 leave DevPlayer 1 to 15.
       addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - tempArray(3) - 10)
       If .GetDevPlayer + Int((addChance / 100) * pointsCounter) <= 95 Then
        tempArray(4) = addChance
       Else
        tempArray(4) = Int(((95 - .GetDevPlayer) / pointsCounter) * 100)
       End If
       ' EvalPot is not drawn at random; it takes whatever percentage remains, then gets the same
       ' 95 limit as the others.
       addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4)
       If .GetEvalPot + Int((addChance / 100) * pointsCounter) <= 95 Then
        tempArray(5) = addChance
       Else
        tempArray(5) = Int(((95 - .GetEvalPot) / pointsCounter) * 100)
       End If
       ' Percentage lost to the 95 limits is handed back as five equal floored fifths, so up to 4
       ' points can still go unassigned. For example, 7 left over adds 1 to each share and the
       ' total becomes 98.
       addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4) - tempArray(5)
       If addChance > 0 Then
        tempArray(1) = tempArray(1) + Int(addChance * 0.2)
        tempArray(2) = tempArray(2) + Int(addChance * 0.2)
        tempArray(3) = tempArray(3) + Int(addChance * 0.2)
        tempArray(4) = tempArray(4) + Int(addChance * 0.2)
        tempArray(5) = tempArray(5) + Int(addChance * 0.2)
       End If
       ' Shares become floored rating gains. For example, 150 points with shares of 30, 25, 20, 10
       ' and 15 (Strategy, EvalOff, EvalDef, DevPlayer, EvalPot) on ratings of 30 give 75, 67, 60,
       ' 45 and 52.
       .SetEvalDef(.GetEvalDef + Int(pointsCounter * (tempArray(3) / 100)))
       .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * (tempArray(4) / 100)))
       .SetEvalOff(.GetEvalOff + Int(pointsCounter * (tempArray(2) / 100)))
       .SetStrategy(.GetStrategy + Int(pointsCounter * (tempArray(1) / 100)))
       .SetEvalPot(.GetEvalPot + Int(pointsCounter * (tempArray(5) / 100)))
       ' The budget is fully used here; it is loaded again for the next person.
       pointsCounter = 0
      End If
      ' Slot-one ratings can pass 100, for example through the even split or the leftover fifths,
      ' which the 95 limit does not cover, so each one is clamped.
      If .GetEvalDef > 100 Then
       .SetEvalDef(100)
      End If
      If .GetDevPlayer > 100 Then
       .SetDevPlayer(100)
      End If
      If .GetEvalOff > 100 Then
       .SetEvalOff(100)
      End If
      If .GetStrategy > 100 Then
       .SetStrategy(100)
      End If
      If .GetEvalPot > 100 Then
       .SetEvalPot(100)
      End If
      ' Each rating's second slot is its slot-one value raised by its own random percent, then
      ' floored. levelCounter is 1 throughout this GM pass, so the uplift is 0 to 10 percent; for
      ' example, 60 with a roll of 7 becomes 64.
      If levelCounter = 1 Then
       addChance = ModGlobals.RandomRange(0, 10)
       .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
      ElseIf levelCounter = 2 Then
       addChance = ModGlobals.RandomRange(5, 15)
       .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)

      Else
       addChance = ModGlobals.RandomRange(0, 15)
       .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
      End If
      ' Slot two is clamped on its own, since a slot-one 100 can grow to as much as 110 in the
      ' step above.
      If .GetEvalDef(2) > 100 Then
       .SetEvalDef(100, 2)
      End If
      If .GetDevPlayer(2) > 100 Then
       .SetDevPlayer(100, 2)
      End If
      If .GetEvalOff(2) > 100 Then
       .SetEvalOff(100, 2)
      End If
      If .GetStrategy(2) > 100 Then
       .SetStrategy(100, 2)
      End If
      If .GetEvalPot(2) > 100 Then
       .SetEvalPot(100, 2)
      End If
      ' History slots 1 to 3 (experience, wins, losses, playoffs, titles) start at zero.
      statCounter = 1
      Do Until statCounter > 3
       .SetExperience(0, statCounter)
       .SetLosses(0, statCounter)
       .SetPlayoffs(0, statCounter)
       .SetTitles(0, statCounter)
       .SetWins(0, statCounter)
       statCounter = statCounter + 1
      Loop
      ' Negotiation fields are kept in one slot per team index, 1 to 136, and all start at zero.
      statCounter = 1
      Do Until statCounter > 136
       .SetChancesLeft(0, statCounter)
       .SetCurrentDemand(0, statCounter)
       .SetMinimumAccepting(0, statCounter)
       .SetMinimumYears(0, statCounter)
       .SetYearsDemand(0, statCounter)
       statCounter = statCounter + 1
      Loop
      ' Salary: per 100 rating points, Strategy is worth 75,000 and each of the other four
      ' 400,000, and then 15 percent is kept. With all ratings at 50 this gives (37,500 + 800,000)
      ' × 0.15 = 125,625; with all at 100 it gives 251,250.
      tempLong = 0
      tempLong = tempLong + ((.GetStrategy / 100) * 75000)
      tempLong = tempLong + ((.GetEvalOff / 100) * 400000)
      tempLong = tempLong + ((.GetEvalDef / 100) * 400000)
      tempLong = tempLong + ((.GetEvalPot / 100) * 400000)
      tempLong = tempLong + ((.GetDevPlayer / 100) * 400000)
      tempLong = Int(tempLong * 0.15)
      ' Bounded to 50,000 through 1,000,000. With all ratings at 20 the result is 50,250, just
      ' above the floor.
      If tempLong >= 1000000 Then
       tempLong = 1000000
      ElseIf tempLong <= 50000 Then
       tempLong = 50000
      End If
      ' All seven contract years are zeroed before the first ContractYears (1 to 4) of them are
      ' filled, so later years cannot keep an old amount.
      statCounter = 1
      Do Until statCounter > 7
       .SetContractYear(0, statCounter)
       statCounter = statCounter + 1
      Loop
      For statCounter = 1 To .ContractYears
       .SetContractYear(tempLong, statCounter)
      Next
      ' Photo number: rolls of 1 to 40 map to 21 to 60, and rolls of 41 to 80 map to 81 to 120, so
      ' 1 to 20 and 61 to 80 are never chosen.
      addChance = ModGlobals.RandomRange(1, 80)
      If addChance <= 40 Then
       addChance = addChance + 20
      Else
       addChance = addChance + 40
      End If
      .SetNonPlayerPhoto(addChance & ".png")
      ' The clothing style is drawn from 1 up to the ClothesEnd_M bound.
      addChance = ModGlobals.RandomRange(1, ClothesEnd_M)
      .CoachStyle = addChance
      .SetNPPassword("password")
     End With

     ' The Add makes the list length equal to the ID given above. The running object counter then
     ' grows by one per person.
     ModGlobals.NonPlayerList.Add(tempCoach)
     ModGlobals.League.TotalOIDs = ModGlobals.League.TotalOIDs + 1
    End If
    levelCounter = levelCounter + 1
   Loop

   ' Coach slots 1 to 4 are filled for the same team, again only where a slot is empty. The level
   ' also sets CoachLevel, is passed to GetPoints, and picks the uplift range for slot two.
   levelCounter = 1
   Do Until levelCounter > 4
    ' GetCoachID and SetCoachID are indexed by level, and a non-zero entry means the slot is
    ' taken.
    If ModGlobals.TeamList.Item(teamCounter).GetCoachID(levelCounter) = 0 Then
     pointsCounter = GetPoints(ModGlobals.TeamList.Item(teamCounter).Overall, levelCounter)
     tempID = ModGlobals.NonPlayerList.Count + 1
     ' As with the GM, the slot is written before the person is added, so the ID must still match
     ' the list length at the Add.
     ModGlobals.TeamList.Item(teamCounter).SetCoachID(tempID, levelCounter)
     tempCoach = New clsNonPlayer
     With tempCoach
      ' Coaches may be as young as 30, five years below the GM lower bound.
      .Age = ModGlobals.RandomRange(30, 65)
      .Attitude = 100
      ' CoachLevel follows the slot being filled, 1 to 4.
      .CoachLevel = levelCounter
      ' Same contract length as this team's GM and its other coaches.
      .ContractYears = tempRandom
      .Country = ModGlobals.TeamList.Item(teamCounter).Country
      .CrashDefReb = ModGlobals.RandomRange(2, 9)
      .CrashOffReb = ModGlobals.RandomRange(2, 9)
      .DefIntesity = ModGlobals.RandomRange(1, 10)
      .Destiny = ModGlobals.ChooseDestiny
      .FireRating = 0
      .FullCtD = ModGlobals.RandomRange(1, 6)
      .GMPlayoffs = 0
      .GMTitles = 0
      .GMWinSeasons = 0
      .Greed = ModGlobals.RandomRange(2, 9)
      addChance = ModGlobals.RandomRange(1, 100)
      ' The flags are the reverse of the GM block: coach set, GM cleared.
      .IsCoach = True
      .IsGM = False
      .IsHuman = False
      .NonPlayerID = tempID
      .OffPace = ModGlobals.RandomRange(2, 9)
      ' Same Destiny-to-Personality ranges as for GMs.
      If .Destiny = 10 Or .Destiny = 15 Then
       .Personality = ModGlobals.RandomRange(1, 2)
      ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
       .Personality = ModGlobals.RandomRange(2, 4)
      ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
       .Personality = ModGlobals.RandomRange(4, 7)
      ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
       .Personality = ModGlobals.RandomRange(6, 8)
      Else
       .Personality = ModGlobals.RandomRange(8, 10)
      End If
      .PlayerPref = ModGlobals.RandomRange(2, 9)
      .Rotation = ModGlobals.RandomRange(2, 9)
      .TeamID = ModGlobals.TeamList.Item(teamCounter).TeamID
      .UniqueNPID = .NonPlayerID
      .ZoneD = ModGlobals.RandomRange(2, 9)
      ' Same country-name lookup for the name generators; a missing row stops the routine here as
      ' well.
      tempStr = CStr(CType(ModGlobals.g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & .Country), List(Of Dictionary(Of String, Object)))(0).Item("Country"))
      .SetFirstName(ModGlobals.GetFirstName(False, tempStr, 0))
      .SetLastName(ModGlobals.GetLastName(False, tempStr))
      .SetEvalDef(20)
      .SetDevPlayer(20)
      .SetEvalOff(20)
      .SetStrategy(20)
      .SetEvalPot(20)
      ' Same two-stage spend as for the GM, with the budget from this coach's level.
      pointsCounter = pointsCounter - 100
      addChance = ModGlobals.RandomRange(1, 100)
      If addChance <= 5 Then
       .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.2))
       .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.2))
       .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.2))
       .SetStrategy(.GetStrategy + Int(pointsCounter * 0.2))
       .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.2))
       pointsCounter = 0
      ElseIf addChance <= 10 Then
       If pointsCounter >= 40 Then
        .SetEvalDef(.GetEvalDef + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetEvalDef(.GetEvalDef + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 15 Then
       If pointsCounter >= 40 Then
        .SetDevPlayer(.GetDevPlayer + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetDevPlayer(.GetDevPlayer + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 20 Then
       If pointsCounter >= 40 Then
        .SetEvalOff(.GetEvalOff + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetEvalOff(.GetEvalOff + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 25 Then
       If pointsCounter >= 40 Then
        .SetStrategy(.GetStrategy + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetStrategy(.GetStrategy + pointsCounter)
        pointsCounter = 0
       End If
      ElseIf addChance <= 30 Then
       If pointsCounter >= 40 Then
        .SetEvalPot(.GetEvalPot + 40)
        pointsCounter = pointsCounter - 40
       Else
        .SetEvalPot(.GetEvalPot + pointsCounter)
        pointsCounter = 0
       End If
      Else
       If pointsCounter >= 50 Then
        .SetEvalDef(.GetEvalDef + 10)
        .SetDevPlayer(.GetDevPlayer + 10)
        .SetEvalOff(.GetEvalOff + 10)
        .SetStrategy(.GetStrategy + 10)
        .SetEvalPot(.GetEvalPot + 10)
        pointsCounter = pointsCounter - 50
       Else
        .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.1))
        .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.1))
        .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.1))
        .SetStrategy(.GetStrategy + Int(pointsCounter * 0.1))
        .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.1))
        pointsCounter = Int(pointsCounter * 0.5)
       End If
      End If
      ' The percentage split is the same as the GM's: Strategy first, a coin flip between EvalOff
      ' and EvalDef, DevPlayer with its 10 reserve, then EvalPot takes the rest.
      If pointsCounter >= 0 Then
       statCounter = 1
       Do Until statCounter > 5
        tempArray(statCounter) = 0
        statCounter += 1
       Loop
       addChance = ModGlobals.RandomRange(15, 45)
       If .GetStrategy + Int((addChance / 100) * pointsCounter) <= 95 Then
        tempArray(1) = addChance
       Else
        tempArray(1) = Int(((95 - .GetStrategy) / pointsCounter) * 100)
       End If
       addChance = ModGlobals.RandomRange(1, 100)
       If addChance <= 50 Then
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
        If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(2) = addChance
        Else
         tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
        End If
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - 10)
        If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(3) = addChance
        Else
         tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
        End If
       Else
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
        If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(3) = addChance
        Else
         tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
        End If
        addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(3) - 10)
        If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
         tempArray(2) = addChance
        Else
         tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
        End If
       End If
       ' Both team passes keep the 10 reserve on the DevPlayer draw; the passes for staff without
       ' a team draw it without that reserve.
       addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - tempArray(3) - 10)
       If .GetDevPlayer + Int((addChance / 100) * pointsCounter) <= 95 Then
        tempArray(4) = addChance
       Else
        tempArray(4) = Int(((95 - .GetDevPlayer) / pointsCounter) * 100)
       End If
       addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4)
       If .GetEvalPot + Int((addChance / 100) * pointsCounter) <= 95 Then
        tempArray(5) = addChance
       Else
        tempArray(5) = Int(((95 - .GetEvalPot) / pointsCounter) * 100)
       End If
       addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4) - tempArray(5)
       If addChance > 0 Then
        tempArray(1) = tempArray(1) + Int(addChance * 0.2)
        tempArray(2) = tempArray(2) + Int(addChance * 0.2)
        tempArray(3) = tempArray(3) + Int(addChance * 0.2)
        tempArray(4) = tempArray(4) + Int(addChance * 0.2)
        tempArray(5) = tempArray(5) + Int(addChance * 0.2)
       End If
       .SetEvalDef(.GetEvalDef + Int(pointsCounter * (tempArray(3) / 100)))
       .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * (tempArray(4) / 100)))
       .SetEvalOff(.GetEvalOff + Int(pointsCounter * (tempArray(2) / 100)))
       .SetStrategy(.GetStrategy + Int(pointsCounter * (tempArray(1) / 100)))
       .SetEvalPot(.GetEvalPot + Int(pointsCounter * (tempArray(5) / 100)))
       pointsCounter = 0
      End If
      ' Clamped to 100 for the same reason as in the GM block.
      If .GetEvalDef > 100 Then
       .SetEvalDef(100)
      End If
      If .GetDevPlayer > 100 Then
       .SetDevPlayer(100)
      End If
      If .GetEvalOff > 100 Then
       .SetEvalOff(100)
      End If
      If .GetStrategy > 100 Then
       .SetStrategy(100)
      End If
      If .GetEvalPot > 100 Then
       .SetEvalPot(100)
      End If
      ' Level picks the uplift range: level 1 gets 0 to 10 percent, level 2 gets 5 to 15, and
      ' levels 3 and 4 get 0 to 15. For example, a 70 at level 2 with a roll of 12 becomes 78.
      If levelCounter = 1 Then
       addChance = ModGlobals.RandomRange(0, 10)
       .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 10)
       .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
      ElseIf levelCounter = 2 Then
       addChance = ModGlobals.RandomRange(5, 15)
       .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(5, 15)
       .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)

      Else
       addChance = ModGlobals.RandomRange(0, 15)
       .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
       addChance = ModGlobals.RandomRange(0, 15)
       .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
      End If
      ' Slot-two clamp, as for the GM.
      If .GetEvalDef(2) > 100 Then
       .SetEvalDef(100, 2)
      End If
      If .GetDevPlayer(2) > 100 Then
       .SetDevPlayer(100, 2)
      End If
      If .GetEvalOff(2) > 100 Then
       .SetEvalOff(100, 2)
      End If
      If .GetStrategy(2) > 100 Then
       .SetStrategy(100, 2)
      End If
      If .GetEvalPot(2) > 100 Then
       .SetEvalPot(100, 2)
      End If
      statCounter = 1
      Do Until statCounter > 3
       .SetExperience(0, statCounter)
       .SetLosses(0, statCounter)
       .SetPlayoffs(0, statCounter)
       .SetTitles(0, statCounter)
       .SetWins(0, statCounter)
       statCounter = statCounter + 1
      Loop
      statCounter = 1
      Do Until statCounter > 136
       .SetChancesLeft(0, statCounter)
       .SetCurrentDemand(0, statCounter)
       .SetMinimumAccepting(0, statCounter)
       .SetMinimumYears(0, statCounter)
       .SetYearsDemand(0, statCounter)
       statCounter = statCounter + 1
      Loop
      ' Coaches are paid by the same formula and bounds as GMs, so equal ratings mean equal pay
      ' whatever the role or level.
      tempLong = 0
      tempLong = tempLong + ((.GetStrategy / 100) * 75000)
      tempLong = tempLong + ((.GetEvalOff / 100) * 400000)
      tempLong = tempLong + ((.GetEvalDef / 100) * 400000)
      tempLong = tempLong + ((.GetEvalPot / 100) * 400000)
      tempLong = tempLong + ((.GetDevPlayer / 100) * 400000)
      tempLong = Int(tempLong * 0.15)
      If tempLong >= 1000000 Then
       tempLong = 1000000
      ElseIf tempLong <= 50000 Then
       tempLong = 50000
      End If
      statCounter = 1
      Do Until statCounter > 7
       .SetContractYear(0, statCounter)
       statCounter = statCounter + 1
      Loop
      ' Only the team's 1 to 4 contract years get the salary; the rest stay at zero.
      For statCounter = 1 To .ContractYears
       .SetContractYear(tempLong, statCounter)
      Next
      addChance = ModGlobals.RandomRange(1, 80)
      If addChance <= 40 Then
       addChance = addChance + 20
      Else
       addChance = addChance + 40
      End If
      .SetNonPlayerPhoto(addChance & ".png")
      addChance = ModGlobals.RandomRange(1, ClothesEnd_M)
      .CoachStyle = addChance
      .SetNPPassword("password")
     End With

     ModGlobals.NonPlayerList.Add(tempCoach)
     ModGlobals.League.TotalOIDs = ModGlobals.League.TotalOIDs + 1
    End If
    levelCounter = levelCounter + 1
   Loop

   ' Moves to the next team, where the contract length is drawn again.
   teamCounter = teamCounter + 1
  Loop

  'Free Agents
  teamCounter = 1
  ' In this pass teamCounter only counts 48 GMs without a team. levelCounter cycles 2, 3, 4 and is
  ' used only for the slot-two uplift, because GetPoints always gets level 2 here.
  levelCounter = 2
  Do Until teamCounter > 48
   ' RandomRange(1, 80) minus 10 gives a rating argument from -9 to 70 for GetPoints, since these
   ' GMs have no team Overall.
   addChance = ModGlobals.RandomRange(1, 80) - 10
   pointsCounter = GetPoints(addChance, 2)
   ' Country follows the counter in fixed blocks, so the 48 GMs always cover the same 18 country
   ' IDs. IDs 2, 3, 4, 5, 11, 13, 14, 15, 18 and 25 get 2 each; 8, 9, 17 and 20 get 3 each; 7, 12,
   ' 16 and 19 get 4 each.
   If teamCounter <= 2 Then
    tempDB = 2
   ElseIf teamCounter <= 4 Then
    tempDB = 3
   ElseIf teamCounter <= 6 Then
    tempDB = 4
   ElseIf teamCounter <= 8 Then
    tempDB = 5
   ElseIf teamCounter <= 12 Then
    tempDB = 7
   ElseIf teamCounter <= 15 Then
    tempDB = 8
   ElseIf teamCounter <= 18 Then
    tempDB = 9
   ElseIf teamCounter <= 20 Then
    tempDB = 11
   ElseIf teamCounter <= 24 Then
    tempDB = 12
   ElseIf teamCounter <= 26 Then
    tempDB = 13
   ElseIf teamCounter <= 28 Then
    tempDB = 14
   ElseIf teamCounter <= 30 Then
    tempDB = 15
   ElseIf teamCounter <= 34 Then
    tempDB = 16
   ElseIf teamCounter <= 37 Then
    tempDB = 17
   ElseIf teamCounter <= 39 Then
    tempDB = 18
   ElseIf teamCounter <= 43 Then
    tempDB = 19
   ElseIf teamCounter <= 46 Then
    tempDB = 20
   ElseIf teamCounter <= 48 Then
    tempDB = 25
   End If
   ' The ID comes from the list length as in the team passes, but no team slot records it.
   tempID = ModGlobals.NonPlayerList.Count + 1
   tempCoach = New clsNonPlayer
   With tempCoach
    .Age = ModGlobals.RandomRange(35, 65)
    .Attitude = 100
    ' GMs without a team are also given coach level 4.
    .CoachLevel = 4
    ' Zero contract years and TeamID 0 leave this person without a team. No salary is worked out
    ' in this pass.
    .ContractYears = 0
    .Country = tempDB
    .CrashDefReb = ModGlobals.RandomRange(2, 9)
    .CrashOffReb = ModGlobals.RandomRange(2, 9)
    .DefIntesity = ModGlobals.RandomRange(1, 10)
    .Destiny = ModGlobals.ChooseDestiny
    .FireRating = 0
    .FullCtD = ModGlobals.RandomRange(1, 6)
    .GMPlayoffs = 0
    .GMTitles = 0
    .GMWinSeasons = 0
    .Greed = ModGlobals.RandomRange(2, 9)
    addChance = ModGlobals.RandomRange(1, 100)
    .IsCoach = False
    ' GM flags as in the team GM block.
    .IsGM = True
    .IsHuman = False
    .NonPlayerID = tempID
    .OffPace = ModGlobals.RandomRange(2, 9)
    If .Destiny = 10 Or .Destiny = 15 Then
     .Personality = ModGlobals.RandomRange(1, 2)
    ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
     .Personality = ModGlobals.RandomRange(2, 4)
    ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
     .Personality = ModGlobals.RandomRange(4, 7)
    ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
     .Personality = ModGlobals.RandomRange(6, 8)
    Else
     .Personality = ModGlobals.RandomRange(8, 10)
    End If
    .PlayerPref = ModGlobals.RandomRange(2, 9)
    .Rotation = ModGlobals.RandomRange(2, 9)
    .TeamID = 0
    .UniqueNPID = .NonPlayerID
    .ZoneD = ModGlobals.RandomRange(2, 9)
    tempStr = CStr(CType(ModGlobals.g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & .Country), List(Of Dictionary(Of String, Object)))(0).Item("Country"))
    .SetFirstName(ModGlobals.GetFirstName(False, tempStr, 0))
    .SetLastName(ModGlobals.GetLastName(False, tempStr))
    .SetEvalDef(20)
    .SetDevPlayer(20)
    .SetEvalOff(20)
    .SetStrategy(20)
    .SetEvalPot(20)
    ' Same two-stage spend as for team staff, with the budget from the drawn rating and level 2.
    pointsCounter = pointsCounter - 100
    addChance = ModGlobals.RandomRange(1, 100)
    If addChance <= 5 Then
     .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.2))
     .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.2))
     .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.2))
     .SetStrategy(.GetStrategy + Int(pointsCounter * 0.2))
     .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.2))
     pointsCounter = 0
    ElseIf addChance <= 10 Then
     If pointsCounter >= 40 Then
      .SetEvalDef(.GetEvalDef + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetEvalDef(.GetEvalDef + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 15 Then
     If pointsCounter >= 40 Then
      .SetDevPlayer(.GetDevPlayer + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetDevPlayer(.GetDevPlayer + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 20 Then
     If pointsCounter >= 40 Then
      .SetEvalOff(.GetEvalOff + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetEvalOff(.GetEvalOff + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 25 Then
     If pointsCounter >= 40 Then
      .SetStrategy(.GetStrategy + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetStrategy(.GetStrategy + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 30 Then
     If pointsCounter >= 40 Then
      .SetEvalPot(.GetEvalPot + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetEvalPot(.GetEvalPot + pointsCounter)
      pointsCounter = 0
     End If
    Else
     If pointsCounter >= 50 Then
      .SetEvalDef(.GetEvalDef + 10)
      .SetDevPlayer(.GetDevPlayer + 10)
      .SetEvalOff(.GetEvalOff + 10)
      .SetStrategy(.GetStrategy + 10)
      .SetEvalPot(.GetEvalPot + 10)
      pointsCounter = pointsCounter - 50
     Else
      .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.1))
      .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.1))
      .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.1))
      .SetStrategy(.GetStrategy + Int(pointsCounter * 0.1))
      .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.1))
      pointsCounter = Int(pointsCounter * 0.5)
     End If
    End If
    ' Split as in the team passes, except for the DevPlayer bound further down.
    If pointsCounter >= 0 Then
     statCounter = 1
     Do Until statCounter > 5
      tempArray(statCounter) = 0
      statCounter += 1
     Loop
     addChance = ModGlobals.RandomRange(15, 45)
     If .GetStrategy + Int((addChance / 100) * pointsCounter) <= 95 Then
      tempArray(1) = addChance
     Else
      tempArray(1) = Int(((95 - .GetStrategy) / pointsCounter) * 100)
     End If
     addChance = ModGlobals.RandomRange(1, 100)
     If addChance <= 50 Then
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
      If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(2) = addChance
      Else
       tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
      End If
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - 10)
      If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(3) = addChance
      Else
       tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
      End If
     Else
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
      If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(3) = addChance
      Else
       tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
      End If
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(3) - 10)
      If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(2) = addChance
      Else
       tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
      End If
     End If
     ' DevPlayer draws from the whole remainder with no 10 reserve, so EvalPot can be left with 0
     ' percent. For example, shares of 30, 25 and 20 let DevPlayer take up to 25, and if it takes
     ' 25 EvalPot gets 0.
     addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - tempArray(3))
     If .GetDevPlayer + Int((addChance / 100) * pointsCounter) <= 95 Then
      tempArray(4) = addChance
     Else
      tempArray(4) = Int(((95 - .GetDevPlayer) / pointsCounter) * 100)
     End If
     addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4)
     If .GetEvalPot + Int((addChance / 100) * pointsCounter) <= 95 Then
      tempArray(5) = addChance
     Else
      tempArray(5) = Int(((95 - .GetEvalPot) / pointsCounter) * 100)
     End If
     addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4) - tempArray(5)
     If addChance > 0 Then
      tempArray(1) = tempArray(1) + Int(addChance * 0.2)
      tempArray(2) = tempArray(2) + Int(addChance * 0.2)
      tempArray(3) = tempArray(3) + Int(addChance * 0.2)
      tempArray(4) = tempArray(4) + Int(addChance * 0.2)
      tempArray(5) = tempArray(5) + Int(addChance * 0.2)
     End If
     .SetEvalDef(.GetEvalDef + Int(pointsCounter * (tempArray(3) / 100)))
     .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * (tempArray(4) / 100)))
     .SetEvalOff(.GetEvalOff + Int(pointsCounter * (tempArray(2) / 100)))
     .SetStrategy(.GetStrategy + Int(pointsCounter * (tempArray(1) / 100)))
     .SetEvalPot(.GetEvalPot + Int(pointsCounter * (tempArray(5) / 100)))
     pointsCounter = 0
    End If
    ' Slot-one clamp to 100, as above.
    If .GetEvalDef > 100 Then
     .SetEvalDef(100)
    End If
    If .GetDevPlayer > 100 Then
     .SetDevPlayer(100)
    End If
    If .GetEvalOff > 100 Then
     .SetEvalOff(100)
    End If
    If .GetStrategy > 100 Then
     .SetStrategy(100)
    End If
    If .GetEvalPot > 100 Then
     .SetEvalPot(100)
    End If
    ' levelCounter is only 2, 3 or 4 here, so level 2 gets 5 to 15 percent and levels 3 and 4 get
    ' 0 to 15.
    If levelCounter = 1 Then
     addChance = ModGlobals.RandomRange(0, 10)
     .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
    ElseIf levelCounter = 2 Then
     addChance = ModGlobals.RandomRange(5, 15)
     .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)

    Else
     addChance = ModGlobals.RandomRange(0, 15)
     .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
    End If
    ' Slot-two clamp, as above.
    If .GetEvalDef(2) > 100 Then
     .SetEvalDef(100, 2)
    End If
    If .GetDevPlayer(2) > 100 Then
     .SetDevPlayer(100, 2)
    End If
    If .GetEvalOff(2) > 100 Then
     .SetEvalOff(100, 2)
    End If
    If .GetStrategy(2) > 100 Then
     .SetStrategy(100, 2)
    End If
    If .GetEvalPot(2) > 100 Then
     .SetEvalPot(100, 2)
    End If
    ' History and per-team negotiation fields start at zero, as for team staff.
    statCounter = 1
    Do Until statCounter > 3
     .SetExperience(0, statCounter)
     .SetLosses(0, statCounter)
     .SetPlayoffs(0, statCounter)
     .SetTitles(0, statCounter)
     .SetWins(0, statCounter)
     statCounter = statCounter + 1
    Loop
    statCounter = 1
    Do Until statCounter > 136
     .SetChancesLeft(0, statCounter)
     .SetCurrentDemand(0, statCounter)
     .SetMinimumAccepting(0, statCounter)
     .SetMinimumYears(0, statCounter)
     .SetYearsDemand(0, statCounter)
     statCounter = statCounter + 1
    Loop
    ' Contract years are zeroed and then left at zero, since these staff have no contract.
    statCounter = 1
    Do Until statCounter > 7
     .SetContractYear(0, statCounter)
     statCounter = statCounter + 1
    Loop
    ' Same photo numbering as team staff: 21 to 60 or 81 to 120.
    addChance = ModGlobals.RandomRange(1, 80)
    If addChance <= 40 Then
     addChance = addChance + 20
    Else
     addChance = addChance + 40
    End If
    .SetNonPlayerPhoto(addChance & ".png")
    addChance = ModGlobals.RandomRange(1, ClothesEnd_M)
    .CoachStyle = addChance
    .SetNPPassword("password")
   End With
   ' Added and counted like team staff; the next ID is one higher.
   ModGlobals.NonPlayerList.Add(tempCoach)
   ModGlobals.League.TotalOIDs = ModGlobals.League.TotalOIDs + 1
   ' The level cycle runs 2, 3, 4, 2 and so on, so the 48 GMs take 16 of each value.
   If levelCounter = 4 Then
    levelCounter = 2
   Else
    levelCounter = levelCounter + 1
   End If
   teamCounter = teamCounter + 1
  Loop

  ' teamCounter is reused here as the coach level, starting at 4 and cycling 4, 2, 3. levelCounter
  ' counts the 130 coaches.
  teamCounter = 4
  levelCounter = 1
  Do Until levelCounter > 130
   ' The rating argument for GetPoints comes from -9 to 70, as for GMs without a team, but the
   ' coach's level is passed as the level.
   addChance = ModGlobals.RandomRange(1, 80) - 10
   pointsCounter = GetPoints(addChance, teamCounter)
   ' Country comes from a weighted roll out of 1000. IDs 7, 12, 16 and 19 each have 111 in 1000; 9
   ' has 83; 8, 17 and 20 have 69; 15 has 56; 11 has 42; 3, 5, 13 and 14 have 28; and 2, 4, 18 and
   ' 25 have 14.
   addChance = ModGlobals.RandomRange(1, 1000)
   If addChance <= 14 Then
    tempDB = 2
   ElseIf addChance <= 42 Then
    tempDB = 3
   ElseIf addChance <= 56 Then
    tempDB = 4
   ElseIf addChance <= 84 Then
    tempDB = 5
   ElseIf addChance <= 195 Then
    tempDB = 7
   ElseIf addChance <= 264 Then
    tempDB = 8
   ElseIf addChance <= 347 Then
    tempDB = 9
   ElseIf addChance <= 389 Then
    tempDB = 11
   ElseIf addChance <= 500 Then
    tempDB = 12
   ElseIf addChance <= 528 Then
    tempDB = 13
   ElseIf addChance <= 556 Then
    tempDB = 14
   ElseIf addChance <= 612 Then
    tempDB = 15
   ElseIf addChance <= 723 Then
    tempDB = 16
   ElseIf addChance <= 792 Then
    tempDB = 17
   ElseIf addChance <= 806 Then
    tempDB = 18
   ElseIf addChance <= 917 Then
    tempDB = 19
   ElseIf addChance <= 986 Then
    tempDB = 20
   ElseIf addChance <= 1000 Then
    tempDB = 25
   End If
   ' The ID comes from the list length as before, with no team slot recording it.
   tempID = ModGlobals.NonPlayerList.Count + 1
   tempCoach = New clsNonPlayer
   With tempCoach
    .Age = ModGlobals.RandomRange(35, 65)
    .Attitude = 100
    ' CoachLevel comes from the cycling counter, so these coaches are only ever at levels 2, 3 or
    ' 4.
    .CoachLevel = teamCounter
    ' No contract years and TeamID 0, as for GMs without a team.
    .ContractYears = 0
    .Country = tempDB
    .CrashDefReb = ModGlobals.RandomRange(2, 9)
    .CrashOffReb = ModGlobals.RandomRange(2, 9)
    .DefIntesity = ModGlobals.RandomRange(1, 10)
    .Destiny = ModGlobals.ChooseDestiny
    .FireRating = 0
    .FullCtD = ModGlobals.RandomRange(1, 6)
    .GMPlayoffs = 0
    .GMTitles = 0
    .GMWinSeasons = 0
    .Greed = ModGlobals.RandomRange(2, 9)
    addChance = ModGlobals.RandomRange(1, 100)
    ' Coach flags: coach set, GM cleared.
    .IsCoach = True
    .IsGM = False
    .IsHuman = False
    .NonPlayerID = tempID
    .OffPace = ModGlobals.RandomRange(2, 9)
    If .Destiny = 10 Or .Destiny = 15 Then
     .Personality = ModGlobals.RandomRange(1, 2)
    ElseIf .Destiny = 1 Or .Destiny = 7 Or .Destiny = 16 Then
     .Personality = ModGlobals.RandomRange(2, 4)
    ElseIf .Destiny = 2 Or .Destiny = 6 Or .Destiny = 8 Or .Destiny = 9 Or .Destiny = 12 Or .Destiny = 13 Or .Destiny = 14 Then
     .Personality = ModGlobals.RandomRange(4, 7)
    ElseIf .Destiny = 4 Or .Destiny = 5 Or .Destiny = 11 Then
     .Personality = ModGlobals.RandomRange(6, 8)
    Else
     .Personality = ModGlobals.RandomRange(8, 10)
    End If
    .PlayerPref = ModGlobals.RandomRange(2, 9)
    .Rotation = ModGlobals.RandomRange(2, 9)
    .TeamID = 0
    .UniqueNPID = .NonPlayerID
    .ZoneD = ModGlobals.RandomRange(2, 9)
    tempStr = CStr(CType(ModGlobals.g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & .Country), List(Of Dictionary(Of String, Object)))(0).Item("Country"))
    .SetFirstName(ModGlobals.GetFirstName(False, tempStr, 0))
    .SetLastName(ModGlobals.GetLastName(False, tempStr))
    .SetEvalDef(20)
    .SetDevPlayer(20)
    .SetEvalOff(20)
    .SetStrategy(20)
    .SetEvalPot(20)
    ' Same two-stage spend, with the budget from the drawn rating and this coach's level.
    pointsCounter = pointsCounter - 100
    addChance = ModGlobals.RandomRange(1, 100)
    If addChance <= 5 Then
     .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.2))
     .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.2))
     .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.2))
     .SetStrategy(.GetStrategy + Int(pointsCounter * 0.2))
     .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.2))
     pointsCounter = 0
    ElseIf addChance <= 10 Then
     If pointsCounter >= 40 Then
      .SetEvalDef(.GetEvalDef + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetEvalDef(.GetEvalDef + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 15 Then
     If pointsCounter >= 40 Then
      .SetDevPlayer(.GetDevPlayer + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetDevPlayer(.GetDevPlayer + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 20 Then
     If pointsCounter >= 40 Then
      .SetEvalOff(.GetEvalOff + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetEvalOff(.GetEvalOff + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 25 Then
     If pointsCounter >= 40 Then
      .SetStrategy(.GetStrategy + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetStrategy(.GetStrategy + pointsCounter)
      pointsCounter = 0
     End If
    ElseIf addChance <= 30 Then
     If pointsCounter >= 40 Then
      .SetEvalPot(.GetEvalPot + 40)
      pointsCounter = pointsCounter - 40
     Else
      .SetEvalPot(.GetEvalPot + pointsCounter)
      pointsCounter = 0
     End If
    Else
     If pointsCounter >= 50 Then
      .SetEvalDef(.GetEvalDef + 10)
      .SetDevPlayer(.GetDevPlayer + 10)
      .SetEvalOff(.GetEvalOff + 10)
      .SetStrategy(.GetStrategy + 10)
      .SetEvalPot(.GetEvalPot + 10)
      pointsCounter = pointsCounter - 50
     Else
      .SetEvalDef(.GetEvalDef + Int(pointsCounter * 0.1))
      .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * 0.1))
      .SetEvalOff(.GetEvalOff + Int(pointsCounter * 0.1))
      .SetStrategy(.GetStrategy + Int(pointsCounter * 0.1))
      .SetEvalPot(.GetEvalPot + Int(pointsCounter * 0.1))
      pointsCounter = Int(pointsCounter * 0.5)
     End If
    End If
    ' Split as in the other passes, with the unreserved DevPlayer draw used for staff without a
    ' team.
    If pointsCounter >= 0 Then
     statCounter = 1
     Do Until statCounter > 5
      tempArray(statCounter) = 0
      statCounter += 1
     Loop
     addChance = ModGlobals.RandomRange(15, 45)
     If .GetStrategy + Int((addChance / 100) * pointsCounter) <= 95 Then
      tempArray(1) = addChance
     Else
      tempArray(1) = Int(((95 - .GetStrategy) / pointsCounter) * 100)
     End If
     addChance = ModGlobals.RandomRange(1, 100)
     If addChance <= 50 Then
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
      If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(2) = addChance
      Else
       tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
      End If
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - 10)
      If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(3) = addChance
      Else
       tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
      End If
     Else
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - 20)
      If .GetEvalDef + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(3) = addChance
      Else
       tempArray(3) = Int(((95 - .GetEvalDef) / pointsCounter) * 100)
      End If
      addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(3) - 10)
      If .GetEvalOff + Int((addChance / 100) * pointsCounter) <= 95 Then
       tempArray(2) = addChance
      Else
       tempArray(2) = Int(((95 - .GetEvalOff) / pointsCounter) * 100)
      End If
     End If
     ' DevPlayer is again drawn without the 10 reserve, so EvalPot may start the leftover step at
     ' 0 percent.
     addChance = ModGlobals.RandomRange(1, 100 - tempArray(1) - tempArray(2) - tempArray(3))
     If .GetDevPlayer + Int((addChance / 100) * pointsCounter) <= 95 Then
      tempArray(4) = addChance
     Else
      tempArray(4) = Int(((95 - .GetDevPlayer) / pointsCounter) * 100)
     End If
     addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4)
     If .GetEvalPot + Int((addChance / 100) * pointsCounter) <= 95 Then
      tempArray(5) = addChance
     Else
      tempArray(5) = Int(((95 - .GetEvalPot) / pointsCounter) * 100)
     End If
     addChance = 100 - tempArray(1) - tempArray(2) - tempArray(3) - tempArray(4) - tempArray(5)
     If addChance > 0 Then
      tempArray(1) = tempArray(1) + Int(addChance * 0.2)
      tempArray(2) = tempArray(2) + Int(addChance * 0.2)
      tempArray(3) = tempArray(3) + Int(addChance * 0.2)
      tempArray(4) = tempArray(4) + Int(addChance * 0.2)
      tempArray(5) = tempArray(5) + Int(addChance * 0.2)
     End If
     .SetEvalDef(.GetEvalDef + Int(pointsCounter * (tempArray(3) / 100)))
     .SetDevPlayer(.GetDevPlayer + Int(pointsCounter * (tempArray(4) / 100)))
     .SetEvalOff(.GetEvalOff + Int(pointsCounter * (tempArray(2) / 100)))
     .SetStrategy(.GetStrategy + Int(pointsCounter * (tempArray(1) / 100)))
     .SetEvalPot(.GetEvalPot + Int(pointsCounter * (tempArray(5) / 100)))
     pointsCounter = 0
    End If
    If .GetEvalDef > 100 Then
     .SetEvalDef(100)
    End If
    If .GetDevPlayer > 100 Then
     .SetDevPlayer(100)
    End If
    If .GetEvalOff > 100 Then
     .SetEvalOff(100)
    End If
    If .GetStrategy > 100 Then
     .SetStrategy(100)
    End If
    If .GetEvalPot > 100 Then
     .SetEvalPot(100)
    End If
    ' teamCounter is only 2, 3 or 4 here, so level 2 coaches get 5 to 15 percent and levels 3 and
    ' 4 get 0 to 15.
    If teamCounter = 1 Then
     addChance = ModGlobals.RandomRange(0, 10)
     .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 10)
     .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
    ElseIf teamCounter = 2 Then
     addChance = ModGlobals.RandomRange(5, 15)
     .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(5, 15)
     .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)

    Else
     addChance = ModGlobals.RandomRange(0, 15)
     .SetEvalDef(Int(.GetEvalDef * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetDevPlayer(Int(.GetDevPlayer * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetEvalOff(Int(.GetEvalOff * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetStrategy(Int(.GetStrategy * (1 + (addChance / 100))), 2)
     addChance = ModGlobals.RandomRange(0, 15)
     .SetEvalPot(Int(.GetEvalPot * (1 + (addChance / 100))), 2)
    End If
    ' Slot-two clamp to 100.
    If .GetEvalDef(2) > 100 Then
     .SetEvalDef(100, 2)
    End If
    If .GetDevPlayer(2) > 100 Then
     .SetDevPlayer(100, 2)
    End If
    If .GetEvalOff(2) > 100 Then
     .SetEvalOff(100, 2)
    End If
    If .GetStrategy(2) > 100 Then
     .SetStrategy(100, 2)
    End If
    If .GetEvalPot(2) > 100 Then
     .SetEvalPot(100, 2)
    End If
    statCounter = 1
    Do Until statCounter > 3
     .SetExperience(0, statCounter)
     .SetLosses(0, statCounter)
     .SetPlayoffs(0, statCounter)
     .SetTitles(0, statCounter)
     .SetWins(0, statCounter)
     statCounter = statCounter + 1
    Loop
    statCounter = 1
    Do Until statCounter > 136
     .SetChancesLeft(0, statCounter)
     .SetCurrentDemand(0, statCounter)
     .SetMinimumAccepting(0, statCounter)
     .SetMinimumYears(0, statCounter)
     .SetYearsDemand(0, statCounter)
     statCounter = statCounter + 1
    Loop
    ' Contract years stay at zero for these coaches.
    statCounter = 1
    Do Until statCounter > 7
     .SetContractYear(0, statCounter)
     statCounter = statCounter + 1
    Loop
    addChance = ModGlobals.RandomRange(1, 80)
    If addChance <= 40 Then
     addChance = addChance + 20
    Else
     addChance = addChance + 40
    End If
    .SetNonPlayerPhoto(addChance & ".png")
    addChance = ModGlobals.RandomRange(1, ClothesEnd_M)
    .CoachStyle = addChance
    .SetNPPassword("password")
   End With
   ' Each addition raises the list length, so the next coach's ID is one higher, and the object
   ' counter grows with it.
   ModGlobals.NonPlayerList.Add(tempCoach)
   ModGlobals.League.TotalOIDs = ModGlobals.League.TotalOIDs + 1
   ' The level cycle of 4, 2, 3 over 130 coaches gives 44 at level 4 and 43 each at levels 2 and
   ' 3.
   If teamCounter = 4 Then
    teamCounter = 2
   Else
    teamCounter = teamCounter + 1
   End If
   ' Counts coaches until 130 have been made.
   levelCounter = levelCounter + 1
  Loop

 End Sub


End Class
