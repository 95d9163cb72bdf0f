Partial Module ModGlobals
    ''' <summary>
    ''' The salary cap the salary tables are written for. League.SalaryCap / SalaryFactor scales
    ''' them to the league's current cap (the cap of a new league gives 1).
    ''' </summary>
    Public Const SalaryFactor As Long = 112414000
    Public Const TwoWayFactor As Long = 112414000

    ''' <summary>
    ''' A player's value in credits on the scale of the generators (CRookieGen.SetInitialRatings):
    ''' a season of 82 games of points, assists, rebounds, blocks and steals less turnovers,
    ''' missed free throws and missed shots, plus 150 for a defender of 80 or more, at least 1.
    ''' Slot s gives the eight rated skills; shooting, free throws, drawn fouls, shot preferences and
    ''' locations come from slot 1. bDisplayed reads slots 3/4 back from the 1-10 scale of rating
    ''' mode 1.
    ''' </summary>
    Private Function CreditValue(ByVal p As clsPlayer, ByVal s As Integer, Optional ByVal bDisplayed As Boolean = False) As Integer
        Dim r(8) As Double
        Dim dDrive As Double, dFG As Double, dAst As Double, dValue As Double
        Dim i As Integer
        ' An empty slot (player 0) is worth nothing.
        If p Is Nothing Then Return 0
        With p
            r(1) = .GetScoring(s)
            r(2) = .GetPassing(s)
            r(3) = .GetOReb(s)
            r(4) = .GetDReb(s)
            r(5) = .GetBlock(s)
            r(6) = .GetSteal(s)
            r(7) = .GetHandling(s)
            r(8) = .GetDefender(s)
            If bDisplayed And League.RatingMode = 1 Then
                For i = 1 To 8
                    r(i) = r(i) * 7.3 + 20
                Next i
            End If
            ' Drive shots count as paint shots and come off the above-the-break share.
            If .GetPrefDriveShot(1) > 0 And (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) > 0 Then
                dDrive = Int(.GetPrefDriveShot(1) / (.GetPrefDriveShot(1) + .GetPrefPostUp(1) + .GetPrefPullUp(1) + .GetPrefCS(1)) * 100)
            End If
            dFG = ((.GetFG_RA(1) + .GetFG_ITP(1)) / 200) * (.GetLocPaint(1) + dDrive) + (.GetFG_MID(1) / 100) * .GetLocMidrange(1) + (.GetFG_COR(1) / 100) * .GetLocCorner(1) + (.GetFG_ATB(1) / 100) * (.GetLocATB(1) - dDrive)
            dAst = (r(2) - 30) / 70 * 11
            dValue = (r(1) - 30) / 70 * 30 + dAst + (r(3) - 30) / 70 * 4.5 + (r(4) - 30) / 70 * 11 + (r(5) - 30) / 70 * 3.5 + (r(6) - 30) / 70 * 2.5
            ' Turnovers: handling is held at 30 or more as the generators do, so the divisor stays positive.
            dValue = dValue - dAst / ((Math.Max(r(7), 30) - 29) / 70 * 4.5)
            dValue = dValue - (100 - .GetFT(1)) / 100 * ((r(1) - 20) * 0.06 + .GetDrawFoul(1) * 0.22)
            dValue = dValue - (1 - dFG / 100) * ((r(1) - 20) / 4)
        End With
        CreditValue = Int(dValue * 82)
        If r(8) >= 80 Then CreditValue = CreditValue + 150
        If CreditValue < 1 Then CreditValue = 1
    End Function

    ''' <summary>
    ''' Current credits from the player's current ratings (slot 1).
    ''' </summary>
    Public Function CalcCredits(ByVal iPID As Integer) As Integer
        Return CreditValue(PlayerList.Item(iPID), 1)
    End Function

    ''' <summary>
    ''' Potential credits from the potential ratings (slot 2).
    ''' </summary>
    Public Function CalcPOTCredits(ByVal iPID As Integer) As Integer
        Return CreditValue(PlayerList.Item(iPID), 2)
    End Function

    ''' <summary>
    ''' Credits from the scouted ratings in slot 3 or 4, read on their 30-100 scale.
    ''' </summary>
    Public Function CalcSCOUTCredits(ByVal iPID As Integer, ByVal iSlot As Integer) As Integer
        Return CreditValue(PlayerList.Item(iPID), iSlot)
    End Function

    ''' <summary>
    ''' Credits as half stars, 1 to 10, for GetRatingStarCode and its siblings: full stars at the
    ''' credit bands 630, 1250, 1950 and 2340 (2, 3, 4 and 5 stars), half a star above the middle
    ''' of each band.
    ''' </summary>
    Private Function StarsFromCredits(ByVal iCredits As Integer) As Integer
        If iCredits >= 2340 Then Return 10
        If iCredits >= 2145 Then Return 9
        If iCredits >= 1950 Then Return 8
        If iCredits >= 1600 Then Return 7
        If iCredits >= 1250 Then Return 6
        If iCredits >= 940 Then Return 5
        If iCredits >= 630 Then Return 4
        If iCredits >= 315 Then Return 3
        If iCredits >= 150 Then Return 2
        Return 1
    End Function

    ''' <summary>
    ''' Star rating (half stars, 1 to 10) from the displayed ratings (slot 3).
    ''' </summary>
    Public Function GetRating(ByVal iPID As Integer) As Integer
        Return StarsFromCredits(CreditValue(PlayerList.Item(iPID), 3, True))
    End Function

    ''' <summary>
    ''' Potential star rating from the displayed potentials (slot 4).
    ''' </summary>
    Public Function GetRatingPot(ByVal iPID As Integer) As Integer
        Return StarsFromCredits(CreditValue(PlayerList.Item(iPID), 4, True))
    End Function

    ''' <summary>
    ''' Inside ("I") or outside ("O") shooting from the displayed percentages (slot 3), the same
    ''' indexes the live game page works out: inside 70% rim and 30% in-paint, full at 70;
    ''' outside 55% midrange, 18% corner and 27% above the break, full at 50. 0-100, or 1-10 in
    ''' rating mode 1.
    ''' </summary>
    Public Function DisplayFGRating(ByVal iPID As Integer, ByVal sType As String) As Integer
        Dim dRate As Double
        Dim iRating As Integer
        With PlayerList.Item(iPID)
            If sType = "I" Then
                dRate = Math.Min(.GetFG_RA(3) * 0.7 + .GetFG_ITP(3) * 0.3, 70)
                iRating = Int(dRate / 70 * 100)
            Else
                dRate = Math.Min(.GetFG_MID(3) * 0.55 + .GetFG_COR(3) * 0.18 + .GetFG_ATB(3) * 0.27, 50)
                iRating = Int(dRate / 50 * 100)
            End If
        End With
        If League.RatingMode = 1 Then
            iRating = Math.Max(1, Math.Min(10, Int((iRating - 20) / 7.3)))
        End If
        Return iRating
    End Function

    ''' <summary>
    ''' What a player is worth in a year, by the free-agent salary table at middling greed, scaled
    ''' to the cap and held to the league minimum and maximum for his experience.
    ''' </summary>
    Public Function GetCredDollarValue(ByVal iPID As Integer) As Integer
        Dim dValue As Double
        With PlayerList.Item(iPID)
            If .Credits >= 2250 Then
                dValue = League.GetLeagueMax(.GetExperience(1))
            ElseIf .Credits >= 1950 Then
                dValue = League.GetLeagueMax(.GetExperience(1)) * 0.95
            ElseIf .Credits >= 1770 Then
                dValue = League.GetLeagueMax(.GetExperience(1)) * 0.9
            ElseIf .Credits >= 1600 Then
                dValue = .Credits * 7500
            ElseIf .Credits >= 1250 Then
                dValue = .Credits * 7000
            ElseIf .Credits >= 1085 Then
                dValue = .Credits * 6500
            ElseIf .Credits >= 630 Then
                dValue = .Credits * 5000
            ElseIf .Credits >= 370 Then
                dValue = .Credits * 2500
            Else
                dValue = League.GetLeagueMin(.GetExperience(1)) * 1.1
            End If
            dValue = Int(dValue * (League.SalaryCap / SalaryFactor) / 100) * 100
            If dValue > League.GetLeagueMax(.GetExperience(1)) Then dValue = League.GetLeagueMax(.GetExperience(1))
            If dValue < League.GetLeagueMin(.GetExperience(1)) Then dValue = League.GetLeagueMin(.GetExperience(1))
        End With
        Return CInt(dValue)
    End Function

    ''' <summary>
    ''' The most a team offers a coach for slot 1 (head coach, 5% of the cap) or slots 2-4
    ''' (assistants, 0.5%), 20% more or less for each OwnerSpend level above or below 3.
    ''' Development and European clubs pay a tenth of that.
    ''' </summary>
    Public Function CalcCoachMaxPay(ByVal iTeam As Integer, ByVal iOwnerSpend As Integer, ByVal iSlot As Integer) As Integer
        Dim dShare As Double
        If iSlot = 1 Then dShare = 0.05 Else dShare = 0.005
        dShare = dShare * (1 + (iOwnerSpend - 3) * 0.2)
        If TeamList.Item(iTeam).TeamID > 32 Then dShare = dShare / 10
        Return CInt(Int(League.SalaryCap * dShare))
    End Function

    ''' <summary>
    ''' The payroll the owner allows: 90% of the cap at OwnerSpend 1, the cap at 2, halfway to the
    ''' luxury cap at 3, the luxury cap at 4 and 10% above it at 5.
    ''' </summary>
    Public Function CalculatePlayerBudget(ByVal iTeam As Integer) As Long
        Select Case TeamList.Item(iTeam).OwnerSpend
            Case Is <= 1 : Return CLng(Int(League.SalaryCap * 0.9))
            Case 2 : Return League.SalaryCap
            Case 3 : Return (CLng(League.SalaryCap) + League.LuxuryCap) \ 2
            Case 4 : Return League.LuxuryCap
            Case Else : Return CLng(Int(League.LuxuryCap * 1.1))
        End Select
    End Function

    ''' <summary>
    ''' The owner's budget for coaches and training staff: 6.5% of the cap plus 0.5% for each
    ''' OwnerSpend level. Coaches take about 6.5% (ExamineStaffBudget), the rest pays the
    ''' training levels of 0.5% each (GetTrainingCosts).
    ''' </summary>
    Public Function CalculateStaffBudget(ByVal iTeam As Integer) As Long
        Return CLng(Int(League.SalaryCap * (0.065 + 0.005 * TeamList.Item(iTeam).OwnerSpend)))
    End Function

    ''' <summary>
    ''' Cost of the team's training staff level: 0.5% of the cap for each level, as the staff page
    ''' lists them.
    ''' </summary>
    Public Function GetTrainingCosts(ByVal iTeam As Integer) As Long
        Return CLng(Int(League.SalaryCap * 0.005 * TeamList.Item(iTeam).TrainingStaff))
    End Function
End Module
