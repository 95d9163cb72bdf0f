' Holds one team's data as a plain record: public integer and boolean fields for standings,
' finances, ownership, playoffs, attendance and tactics, plus private strings and fixed-size
' arrays reached only through Get and Set pairs. Array accessors read or write one slot at the
' given zero-based index with no checking, so an index above a declared bound raises
' IndexOutOfRangeException, and every array setter takes the value before the index. GetOwnerPhoto
' alone computes its result: it looks in the owners graphics folder for an image named after the
' owner, then for the stored photo under fac/, then falls back to default.jpg.
Option Strict Off
Option Explicit On
Public Class clsTeam
    ''' <summary>
    ''' clsTeamList keys each team by the string form of this value, so two teams added to one list
    ''' must differ here.
    ''' </summary>
    Public TeamID As Integer ' Unique team number to code with
    Public OrigID As Integer ' Team original ID number
    Public AffilID As Integer ' Affiliate team EBA
    Public Country As Integer ' Country-based competition
    Public Overall As Integer ' Overall team strength for non-NBA teams (def 50)
    Private CityName As String
    Private TeamName As String ' Team Name
    Private TeamAbbrev As String
    ''' <summary>
    ''' Five slots, indexes 0 to 4, because a VB array declaration gives the last index rather than
    ''' the count; every private array below follows the same rule.
    ''' </summary>
    Private CoachID(4) As Integer
    Public GMID As Integer
    Public DivisionID As Integer ' 1-6 division
    Public ConferenceID As Integer ' 1-2 conference
    Public Wins As Integer ' Team wins
    Public Losses As Integer ' Team losses
    Public WinPct As Integer ' Winning percentage
    Public ConfWins As Integer ' Conference wins
    Public ConfLosses As Integer ' Conference losses
    Public DivWins As Integer ' Division wins
    Public DivLosses As Integer ' Division losses
    Public HomeWins As Integer ' Home wins
    Public HomeLosses As Integer ' Home losses
    Public AwayWins As Integer ' Away wins
    Public AwayLosses As Integer ' Away losses
    ''' <summary>
    ''' 137 slots, 0 to 136; wins and losses against one opponent are read with the same index here
    ''' and in vsTeamL.
    ''' </summary>
    Private vsTeamW(136) As Integer ' Record vs team X
    Private vsTeamL(136) As Integer ' Record vs team X
    Private Arena As String ' Home arena name
    Public Capacity As Integer ' Arena seat capacity
    Public YearBuilt As Integer ' Year arena built
    Public ExecutiveSeats As Integer ' Number of executive seats
    Public Cash As Integer ' Amount of cash on hand
    Public CityID As Integer
    Public TeamFansPct As Integer ' Percentage of fan loyalty (50% start)
    Public RankLast As Integer ' Last week's ranking
    Public RankCurrent As Integer ' Current week's ranking
    Public TeamSalary As Integer ' Team salary
    Public TotalCutSalary As Integer ' Total cut salary
    Public MLEAmount As Integer ' Amount of dollars left on MLE
    ''' <summary>
    ''' Eight slots, 0 to 7; by the field comment the injured-reserve amount is the one at index 7,
    ''' after the seven tagged salaries in 0 to 6.
    ''' </summary>
    Private CutSalary(7) As Integer ' Tagged salaries, in order (injured reserve is last in this array)
    Public CapStatus As Integer ' The current salary cap status of this team
    ''' <summary>
    ''' Shares the 0 to 4 range with CoachOfferSalary, CoachOfferYears and CoachID, so one index can
    ''' address the same slot in all four.
    ''' </summary>
    Private CoachOffering(4) As Integer
    Private CoachOfferSalary(4) As Integer
    Private CoachOfferYears(4) As Integer
    ''' <summary>
    ''' 51 slots, 0 to 50.
    ''' </summary>
    Private Targets(50) As Integer ' Free agent target offers
    Public PitchesLeft As Integer ' Number of pitches left before trigger is triggered
    Public UsedLowException As Boolean ' Used the low exception already?
    Public UsedMidException As Boolean ' Used the mid exception already?
    Public OfferedLowException As Boolean ' Offered the low exception this week?
    Public OfferedMidException As Boolean ' Offered the mid exception this week?

    ''' <summary>
    ''' Kept apart from CurrentPlayers; nothing in this class keeps the count and the array in step.
    ''' </summary>
    Public NumPlayers As Integer ' Total players on roster
    Public NumInactive As Integer ' Total players on practice squad

    Public HumanOwned As Boolean
    Public OwnerSpend As Integer
    Public OwnerWin As Integer
    Public OwnerPatience As Integer
    Public OwnerStar As Integer
    Public YearsOwned As Integer
    Public TrainingStaff As Integer

    Private OwnerName As String
    Private OwnerPhoto As String

    Public PlanSpend As Integer
    Public PlanWin As Integer

    Public ManageDLRoster As Boolean
    Public ManageDLLineup As Boolean

    Public EuroComp As Integer ' Level of European cup participation (#)
    Public EuroGroup As String ' Euro group letter (A, B, C, D)
    Public PlayoffSeed As Integer
    Public PlayoffWins As Integer
    Public PlayoffLosses As Integer
    Public StillInPlayoffs As Boolean
    Public DraftRank As Integer
    ''' <summary>
    ''' Seven slots, 0 to 6.
    ''' </summary>
    Private DraftPicks(6) As Integer

    Public GamesPlayed As Integer
    Public TotalAttend As Integer
    Public AvgAttend As Integer
    Public TeamWins As Integer
    Public TeamLosses As Integer
    Public TeamChampionships As Integer
    Public TeamPlayoffs As Integer

    ''' <summary>
    ''' 16 slots, 0 to 15.
    ''' </summary>
    Private DepthChart(15) As Integer
    ''' <summary>
    ''' 21 slots, 0 to 20, the same size as LastYearPlayers so one loop bound serves both.
    ''' </summary>
    Private CurrentPlayers(20) As Integer
    Private LastYearPlayers(20) As Integer
    ''' <summary>
    ''' A 6 by 27 grid: the first index runs 0 to 5 and the second, passed as iPeriod by the
    ''' accessors, runs 0 to 26; LockedMatrix has the same shape.
    ''' </summary>
    Private SubMatrix(5, 26) As Integer
    Private LockedMatrix(5, 26) As Integer

    ''' <summary>
    ''' DefDepth, DefAssign and DefMatchup each have six slots, 0 to 5.
    ''' </summary>
    Private DefDepth(5) As Integer
    Private DefAssign(5) As Integer
    Private DefMatchup(5) As Integer
    ''' <summary>
    ''' Seven slots, 0 to 6, one more than the defensive arrays above.
    ''' </summary>
    Private OffPlays(6) As Integer

    Public OffStrat As Integer
    Public DefM2MStrat As Integer

    ''' <summary>
    ''' Three slots, 0 to 2.
    ''' </summary>
    Private TwoWayPlayers(2) As Integer
    ''' <summary>
    ''' 101 slots, 0 to 100.
    ''' </summary>
    Private RookieFollow(100) As Integer

    Public UseCoachSetting As Boolean

    Private LogoPath As String
    Private CourtPath As String
    Private HomeJerseyPath As String
    Private AwayJerseyPath As String
    Private AltJerseyPath As String
    Private RetiredJerseyPath As String
    Private JerseyFont As String
    Public PrimeColor As Integer
    Public SecondColor As Integer
    Public HomeNoColor As Integer
    Public AwayNoColor As Integer
    Public AltNoColor As Integer

    ''' <summary>
    ''' 13 slots, 0 to 12.
    ''' </summary>
    Private ScoutRegion(12) As Integer

    ''' <summary>
    ''' The five TC_Pos arrays each have six slots, 0 to 5, and are reached only through their own
    ''' Get and Set pairs.
    ''' </summary>
    Private TC_Pos_Hdl(5) As Integer
    Private TC_Pos_Pass(5) As Integer
    Private TC_Pos_Reb(5) As Integer
    Private TC_Pos_Def(5) As Integer
    Private TC_Pos_Off(5) As Integer
    Public TC_Team_Scrimmage As Integer
    Public TC_Team_Film As Integer
    Public TC_Team_Running As Integer
    Public TC_Team_OffSet As Integer
    Public TC_Team_DefSet As Integer
    Public TC_Team_Strategy As Integer

    Public Function GetCityName() As String
        GetCityName = CityName
    End Function

    Public Sub SetCityName(ByVal sCityName As String)
        CityName = sCityName
    End Sub

    Public Function GetTeamName() As String
        GetTeamName = TeamName
    End Function

    Public Sub SetTeamName(ByVal sTeamName As String)
        TeamName = sTeamName
    End Sub

    Public Function GetOwnerName() As String
        GetOwnerName = OwnerName
    End Function

    Public Sub SetOwnerName(ByVal sOwnerName As String)
        OwnerName = sOwnerName
    End Sub

    Public Function GetOwnerPhoto() As String
        ' The owner name is trimmed, lower-cased and has spaces turned to underscores, so "Team
        ' Owner" becomes team_owner; this branch is taken only when Dir finds neither
        ' team_owner.jpg nor team_owner.png in the owners folder.
        If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/owners/" & Replace(Trim(LCase(OwnerName)), " ", "_") & ".jpg") = "" And Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/owners/" & Replace(Trim(LCase(OwnerName)), " ", "_") & ".png") = "" Then
            ' With no name-based image, the stored OwnerPhoto file is tried under the fac
            ' subfolder; results are relative to the owners folder, hence the fac/ prefix on the
            ' returned name.
            If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/owners/fac/" & Trim(OwnerPhoto)) = "" Then
                ' default.jpg is returned without checking that it exists.
                GetOwnerPhoto = "default.jpg"
            Else
                GetOwnerPhoto = "fac/" & Trim(OwnerPhoto)
            End If
        Else
            ' When both extensions exist the .png wins, since .jpg is chosen only when the .png
            ' probe finds nothing; with only team_owner.jpg on disk the result is team_owner.jpg.
            If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/owners/" & Replace(Trim(LCase(OwnerName)), " ", "_") & ".png") = "" Then
                GetOwnerPhoto = Replace(Trim(LCase(OwnerName)), " ", "_") & ".jpg"
            Else
                GetOwnerPhoto = Replace(Trim(LCase(OwnerName)), " ", "_") & ".png"
            End If
        End If
    End Function

    Public Function GetOwnerPhotoPath() As String
        ' Returns the stored value as set, untrimmed and with no file check, unlike GetOwnerPhoto.
        GetOwnerPhotoPath = OwnerPhoto
    End Function

    Public Sub SetOwnerPhoto(ByVal sPhoto As String)
        ' GetOwnerPhoto trims this value and looks for it as a file name under owners/fac/.
        OwnerPhoto = sPhoto
    End Sub

    Public Function GetTeamAbbrev() As String
        GetTeamAbbrev = TeamAbbrev
    End Function

    Public Sub SetTeamAbbrev(ByVal sTeamAbbrev As String)
        TeamAbbrev = sTeamAbbrev
    End Sub

    Public Function GetArena() As String
        GetArena = Arena
    End Function

    Public Sub SetArena(ByVal sArena As String)
        Arena = sArena
    End Sub

    Public Function GetCutSalary(ByVal iIndex As Integer) As Integer
        GetCutSalary = CutSalary(iIndex)
    End Function

    Public Sub SetCutSalary(ByVal iCutSalary As Integer, ByVal iIndex As Integer)
        ' Value first, index second, as in every array setter here; swapping them would write the
        ' index into the slot chosen by the value.
        CutSalary(iIndex) = iCutSalary
    End Sub

    Public Function GetCoachOffering(ByVal iIndex As Integer) As Integer
        GetCoachOffering = CoachOffering(iIndex)
    End Function

    Public Sub SetCoachOffering(ByVal iCoachOffering As Integer, ByVal iIndex As Integer)
        CoachOffering(iIndex) = iCoachOffering
    End Sub

    Public Function GetCoachOfferSalary(ByVal iIndex As Integer) As Integer
        GetCoachOfferSalary = CoachOfferSalary(iIndex)
    End Function

    Public Sub SetCoachOfferSalary(ByVal iCoachOfferSalary As Integer, ByVal iIndex As Integer)
        CoachOfferSalary(iIndex) = iCoachOfferSalary
    End Sub

    Public Function GetCoachOfferYears(ByVal iIndex As Integer) As Integer
        GetCoachOfferYears = CoachOfferYears(iIndex)
    End Function

    Public Sub SetCoachOfferYears(ByVal iCoachOfferYears As Integer, ByVal iIndex As Integer)
        CoachOfferYears(iIndex) = iCoachOfferYears
    End Sub

    Public Function GetDepthChart(ByVal iIndex As Integer) As Integer
        GetDepthChart = DepthChart(iIndex)
    End Function

    Public Sub SetDepthChart(ByVal iDepthChart As Integer, ByVal iIndex As Integer)
        DepthChart(iIndex) = iDepthChart
    End Sub

    Public Function GetDefDepth(ByVal iIndex As Integer) As Integer
        GetDefDepth = DefDepth(iIndex)
    End Function

    Public Sub SetDefDepth(ByVal iDefDepth As Integer, ByVal iIndex As Integer)
        DefDepth(iIndex) = iDefDepth
    End Sub

    Public Function GetDefAssign(ByVal iIndex As Integer) As Integer
        GetDefAssign = DefAssign(iIndex)
    End Function

    Public Sub SetDefAssign(ByVal iDefAssign As Integer, ByVal iIndex As Integer)
        DefAssign(iIndex) = iDefAssign
    End Sub

    Public Function GetDefMatchup(ByVal iIndex As Integer) As Integer
        GetDefMatchup = DefMatchup(iIndex)
    End Function

    Public Sub SetDefMatchup(ByVal iDefMatchup As Integer, ByVal iIndex As Integer)
        DefMatchup(iIndex) = iDefMatchup
    End Sub

    Public Function GetTargets(ByVal iIndex As Integer) As Integer
        GetTargets = Targets(iIndex)
    End Function

    Public Sub SetTargets(ByVal iTargets As Integer, ByVal iIndex As Integer)
        Targets(iIndex) = iTargets
    End Sub

    Public Function GetRookieFollow(ByVal iIndex As Integer) As Integer
        GetRookieFollow = RookieFollow(iIndex)
    End Function

    Public Sub SetRookieFollow(ByVal iRookie As Integer, ByVal iIndex As Integer)
        RookieFollow(iIndex) = iRookie
    End Sub

    Public Function GetOffPlays(ByVal iIndex As Integer) As Integer
        GetOffPlays = OffPlays(iIndex)
    End Function

    Public Sub SetOffPlays(ByVal iOffPlays As Integer, ByVal iIndex As Integer)
        OffPlays(iIndex) = iOffPlays
    End Sub

    Public Function GetTwoWayPlayers(ByVal iIndex As Integer) As Integer
        GetTwoWayPlayers = TwoWayPlayers(iIndex)
    End Function

    Public Sub SetTwoWayPlayers(ByVal iTwoWay As Integer, ByVal iIndex As Integer)
        TwoWayPlayers(iIndex) = iTwoWay
    End Sub

    Public Function GetDraftPicks(ByVal iIndex As Integer) As Integer
        GetDraftPicks = DraftPicks(iIndex)
    End Function

    Public Sub SetDraftPicks(ByVal iDraftPicks As Integer, ByVal iIndex As Integer)
        DraftPicks(iIndex) = iDraftPicks
    End Sub

    Public Function GetCoachID(ByVal iIndex As Integer) As Integer
        GetCoachID = CoachID(iIndex)
    End Function

    Public Sub SetCoachID(ByVal iCoachID As Integer, ByVal iIndex As Integer)
        CoachID(iIndex) = iCoachID
    End Sub

    Public Function GetCurrentPlayers(ByVal iIndex As Integer) As Integer
        ' Index must be 0 to 20; a slot never written returns 0, the Integer default.
        GetCurrentPlayers = CurrentPlayers(iIndex)
    End Function

    Public Sub SetCurrentPlayers(ByVal iCurrentPlayers As Integer, ByVal iIndex As Integer)
        CurrentPlayers(iIndex) = iCurrentPlayers
    End Sub

    Public Function GetLastYearPlayers(ByVal iIndex As Integer) As Integer
        GetLastYearPlayers = LastYearPlayers(iIndex)
    End Function

    Public Sub SetLastYearPlayers(ByVal iLastYearPlayers As Integer, ByVal iIndex As Integer)
        LastYearPlayers(iIndex) = iLastYearPlayers
    End Sub

    Public Function GetSubMatrix(ByVal iIndex As Integer, ByVal iPeriod As Integer) As Integer
        ' iIndex must be 0 to 5 and iPeriod 0 to 26.
        GetSubMatrix = SubMatrix(iIndex, iPeriod)
    End Function

    Public Sub SetSubMatrix(ByVal iPlayer As Integer, ByVal iIndex As Integer, ByVal iPeriod As Integer)
        ' Arguments run player, index, period, while the grid is addressed as (index, period); the
        ' player value is what gets stored.
        SubMatrix(iIndex, iPeriod) = iPlayer
    End Sub

    Public Function GetLockedMatrix(ByVal iIndex As Integer, ByVal iPeriod As Integer) As Integer
        GetLockedMatrix = LockedMatrix(iIndex, iPeriod)
    End Function

    Public Sub SetLockedMatrix(ByVal iPlayer As Integer, ByVal iIndex As Integer, ByVal iPeriod As Integer)
        ' Same argument order and shape as SetSubMatrix, but LockedMatrix is separate storage, so
        ' writing one grid leaves the other unchanged.
        LockedMatrix(iIndex, iPeriod) = iPlayer
    End Sub

    Public Function GetvsTeamW(ByVal iIndex As Integer) As Integer
        ' Reads only the wins slot; the matching losses come from GetvsTeamL with the same index.
        GetvsTeamW = vsTeamW(iIndex)
    End Function

    Public Sub SetvsTeamW(ByVal ivsTeamW As Integer, ByVal iIndex As Integer)
        vsTeamW(iIndex) = ivsTeamW
    End Sub

    Public Function GetvsTeamL(ByVal iIndex As Integer) As Integer
        GetvsTeamL = vsTeamL(iIndex)
    End Function

    Public Sub SetvsTeamL(ByVal ivsTeamL As Integer, ByVal iIndex As Integer)
        vsTeamL(iIndex) = ivsTeamL
    End Sub

    Public Function GetLogoPath() As String
        ' Returns the stored string unchanged; unlike owner photos no file lookup is made, and a
        ' path never set comes back as Nothing.
        GetLogoPath = LogoPath
    End Function

    Public Sub SetLogoPath(ByVal sLogoPath As String)
        LogoPath = sLogoPath
    End Sub

    Public Function GetCourtPath() As String
        GetCourtPath = CourtPath
    End Function

    Public Sub SetCourtPath(ByVal sCourtPath As String)
        CourtPath = sCourtPath
    End Sub

    Public Function GetHomeJerseyPath() As String
        GetHomeJerseyPath = HomeJerseyPath
    End Function

    Public Sub SetHomeJerseyPath(ByVal sHomeJerseyPath As String)
        HomeJerseyPath = sHomeJerseyPath
    End Sub

    Public Function GetAwayJerseyPath() As String
        GetAwayJerseyPath = AwayJerseyPath
    End Function

    Public Sub SetAwayJerseyPath(ByVal sAwayJerseyPath As String)
        AwayJerseyPath = sAwayJerseyPath
    End Sub

    Public Function GetAltJerseyPath() As String
        GetAltJerseyPath = AltJerseyPath
    End Function

    Public Sub SetAltJerseyPath(ByVal sAltJerseyPath As String)
        AltJerseyPath = sAltJerseyPath
    End Sub

    Public Function GetRetiredJerseyPath() As String
        GetRetiredJerseyPath = RetiredJerseyPath
    End Function

    Public Sub SetRetiredJerseyPath(ByVal sRetiredJerseyPath As String)
        RetiredJerseyPath = sRetiredJerseyPath
    End Sub

    Public Function GetJerseyFont() As String
        GetJerseyFont = JerseyFont
    End Function

    Public Sub SetJerseyFont(ByVal sJerseyFont As String)
        JerseyFont = sJerseyFont
    End Sub

    Public Function GetScoutRegion(ByVal iIndex As Integer) As Integer
        GetScoutRegion = ScoutRegion(iIndex)
    End Function

    Public Sub SetScoutRegion(ByVal iScoutRegion As Integer, ByVal iIndex As Integer)
        ScoutRegion(iIndex) = iScoutRegion
    End Sub

    Public Function GetTC_Pos_Hdl(ByVal iIndex As Integer) As Integer
        GetTC_Pos_Hdl = TC_Pos_Hdl(iIndex)
    End Function

    Public Sub SetTC_Pos_Hdl(ByVal iTC_Pos_Hdl As Integer, ByVal iIndex As Integer)
        TC_Pos_Hdl(iIndex) = iTC_Pos_Hdl
    End Sub

    Public Function GetTC_Pos_Pass(ByVal iIndex As Integer) As Integer
        GetTC_Pos_Pass = TC_Pos_Pass(iIndex)
    End Function

    Public Sub SetTC_Pos_Pass(ByVal iTC_Pos_Pass As Integer, ByVal iIndex As Integer)
        TC_Pos_Pass(iIndex) = iTC_Pos_Pass
    End Sub

    Public Function GetTC_Pos_Reb(ByVal iIndex As Integer) As Integer
        GetTC_Pos_Reb = TC_Pos_Reb(iIndex)
    End Function

    Public Sub SetTC_Pos_Reb(ByVal iTC_Pos_Reb As Integer, ByVal iIndex As Integer)
        TC_Pos_Reb(iIndex) = iTC_Pos_Reb
    End Sub

    Public Function GetTC_Pos_Off(ByVal iIndex As Integer) As Integer
        GetTC_Pos_Off = TC_Pos_Off(iIndex)
    End Function

    Public Sub SetTC_Pos_Off(ByVal iTC_Pos_Off As Integer, ByVal iIndex As Integer)
        TC_Pos_Off(iIndex) = iTC_Pos_Off
    End Sub

    Public Function GetTC_Pos_Def(ByVal iIndex As Integer) As Integer
        GetTC_Pos_Def = TC_Pos_Def(iIndex)
    End Function

    Public Sub SetTC_Pos_Def(ByVal iTC_Pos_Def As Integer, ByVal iIndex As Integer)
        TC_Pos_Def(iIndex) = iTC_Pos_Def
    End Sub

End Class
