Option Strict Off
Option Explicit On
''' <summary>
''' One player record, field for field after Player_Input (Popularity and GamesStored are not
''' kept). Each fixed array runs from 0 to its declared bound, with no range check.
''' </summary>
Public Class clsPlayer
    ''' <summary>
    ''' Public fields are read and written directly by callers. Each private field is reached only
    ''' through its Get/Set pair, and every indexed setter takes the value first and the index
    ''' second, so SetScoring(v, 3) writes slot 3.
    ''' </summary>
    Public PlayerID As Integer
    Public TeamID As Integer
    Public Destiny As Integer
    Public Country As Integer
    ''' <summary>
    ''' These strings hold Nothing until their setters run. GetPhoto still works in that case,
    ''' because &amp; and Trim treat Nothing as an empty string.
    ''' </summary>
    Private FirstName As String
    Private LastName As String
    Private Photo As String
    Private UniqueID As String
    ''' <summary>
    ''' Five independent flags. Nothing in this class stops several from being True at once, and
    ''' nothing ties them to Position.
    ''' </summary>
    Public DepthPG As Boolean
    Public DepthSG As Boolean
    Public DepthSF As Boolean
    Public DepthPF As Boolean
    Public DepthC As Boolean
    Public Inactive As Boolean
    Public Position As Integer
    Public Age As Integer
    ''' <summary>
    ''' Three slots, 0 to 2. An index of 3 or more, or a negative one, makes GetExperience or
    ''' SetExperience throw IndexOutOfRangeException.
    ''' </summary>
    Private Experience(2) As Integer
    Public JerseyNum As Integer
    Public Height As Integer
    Public Weight As Integer
    Private DisplayHeight As String
    Private College As String
    Public DraftRound As Integer
    Public DraftPick As Integer
    Public DraftYear As Integer
    ''' <summary>
    ''' These four are Doubles, unlike the Integer personality fields after them, so fractional
    ''' values are kept exactly as set.
    ''' </summary>
    Public AttitudeC As Double
    Public AttitudeT As Double
    Public AttitudeO As Double
    Public Motivation As Double
    Public Consistency As Integer
    Public Rhythm As Integer
    Public Greed As Integer
    Public Loyalty As Integer
    Public PlayForWinner As Integer
    Public PlayingTime As Integer
    Public Personality As Integer
    Public Durability As Integer
    Public WorkEthic As Integer
    ''' <summary>
    ''' ScoutedCredits and ScoutedPotential have five slots each, 0 to 4, matching the rating arrays
    ''' further down.
    ''' </summary>
    Private ScoutedCredits(4) As Integer
    Private ScoutedPotential(4) As Integer
    Public DunkRate As Integer
    Public RARate As Integer
    ''' <summary>
    ''' The Pref and Loc arrays have three slots each, 0 to 2. Their valid index range is therefore
    ''' narrower than that of the five-slot rating arrays that follow.
    ''' </summary>
    Private PrefPass(2) As Integer
    Private PrefDriveKick(2) As Integer
    Private PrefDriveShot(2) As Integer
    Private PrefPullUp(2) As Integer
    Private PrefCS(2) As Integer
    Private PrefPostUp(2) As Integer
    Private LocPaint(2) As Integer
    Private LocMidrange(2) As Integer
    Private LocCorner(2) As Integer
    Private LocATB(2) As Integer
    ''' <summary>
    ''' Each rating array from Scoring down to FT has five slots, 0 to 4. Each is reached only
    ''' through its own Get/Set pair, so writing one slot leaves every other slot and array
    ''' unchanged.
    ''' </summary>
    Private Scoring(4) As Integer
    Private Passing(4) As Integer
    Private Handling(4) As Integer
    Private OReb(4) As Integer
    Private DReb(4) As Integer
    Private Block(4) As Integer
    Private Steal(4) As Integer
    Private Defender(4) As Integer
    Private Discipline(4) As Integer
    Private DrawFoul(4) As Integer
    ''' <summary>
    ''' Both are plain fields. This class never caps Endurance at EnduranceMax, so any such limit is
    ''' up to the callers.
    ''' </summary>
    Public Endurance As Integer
    Public EnduranceMax As Integer
    Private BballIQ(4) As Integer
    Private FG_RA(4) As Integer
    Private FG_ITP(4) As Integer
    Private FG_MID(4) As Integer
    Private FG_COR(4) As Integer
    Private FG_ATB(4) As Integer
    Private FT(4) As Integer
    Public TimeInjured As Integer
    Public InjuryLength As Integer
    Public DayInjured As Integer
    Public InjuryID As Integer
    Public SubOut As Integer
    Public Credits As Integer
    Public AllStarStarter As Boolean
    Public AllStarReserve As Boolean
    Public RookieStarter As Boolean
    Public RookieReserve As Boolean
    Public SophStarter As Boolean
    Public SophReserve As Boolean
    Public ThreeContestant As Boolean
    Public DunkContestant As Boolean
    Public ThreeScore1 As Integer
    Public ThreeScore2 As Integer
    Public DunkScore1 As Integer
    Public DunkScore2 As Integer
    Public BoomYear As Integer
    Public BustYear As Integer
    Public BreakdownAge As Integer
    ''' <summary>
    ''' ContractYears, ContractYearsLeft and ContractValue are set separately from the ContractYear
    ''' array. This class does not derive any one of them from the others.
    ''' </summary>
    Public ContractYears As Integer
    Public ContractYearsLeft As Integer
    Public ContractValue As Integer
    ''' <summary>
    ''' ContractYear and OptionType each have eight slots, 0 to 7, so both accept the same index
    ''' range through their accessors.
    ''' </summary>
    Private ContractYear(7) As Integer
    Public ContractPitch As Integer
    Private OptionType(7) As Integer
    Public Exception As Boolean
    Public BirdYears As Integer
    Public LastTeamID As Integer
    Public CanBeExtended As Boolean
    Public RookieOptionAvailable As Boolean
    Public RookieOptionTaken As Boolean
    Public IsRFA As Boolean
    Public NinetyDayNoTrade As Boolean
    Public SixtyDayNoTrade As Boolean
    Public ThirtyDayNoTrade As Boolean
    Public DaysLeftUntilTradeable As Integer
    Public NotTradeable As Boolean
    Public TradeBlock As Boolean
    Public OwnedBy As Integer
    Public RightsHeld As Integer
    Public OnTwoWay As Boolean
    Public ServiceDays As Integer
    Public CurrentDemand As Integer
    Public MinimumAccepting As Integer
    Public YearsDemand As Integer
    Public MinimumYears As Integer
    Public RaiseDemand As Integer
    Public MinimumRaise As Integer
    Public ChancesLeft As Integer
    Public HighPoints As Integer
    Public HighRebounds As Integer
    Public HighAssists As Integer
    Public HighBlocks As Integer
    Public HighSteals As Integer
    ''' <summary>
    ''' The career fields are Long (64-bit), while the other counters here are Integer (32-bit).
    ''' </summary>
    Public CareerPoints As Long
    Public CareerRebounds As Long
    Public CareerAssists As Long
    Public CareerBlocks As Long
    Public CareerSteals As Long
    Public HallOfFame As Boolean
    Public PlayerOfGame As Integer
    Public PlayerOfWeek As Integer
    Public PlayerOfMonth As Integer
    Public RookieOfMonth As Integer
    Public TitlesWon As Integer
    Public DoubleDoubles As Integer
    Public TripleDoubles As Integer
    Public WeekScore As Integer
    Public WeekG As Integer
    Public MonthScore As Integer
    Public MonthG As Integer
    Public InNextDraft As Boolean
    Public TC_FT As Integer
    Public TC_FGD As Integer
    Public TC_FGI As Integer
    Public TC_FGJ As Integer
    Public TC_3PT As Integer
    Public TC_Agility As Integer
    Public TC_WeightTrain As Integer
    Public TC_FreeTime As Integer
    ''' <summary>
    ''' The type carries the Global.RALROLIX prefix because, inside this class, the bare name
    ''' clsGameStatsList refers to the property below, which shares the type's name.
    ''' </summary>
    Private mGameStats As Global.RALROLIX.clsGameStatsList

    ''' <summary>
    ''' The player's game log for the season. Callers drop it by setting it to Nothing, and the
    ''' next read starts a new, empty log (the VB6 As New behaviour).
    ''' </summary>
    Public Property clsGameStatsList() As Global.RALROLIX.clsGameStatsList
        Get
            ' On a read, if no list is held (right after construction, or after Nothing was
            ' stored), an empty list is built first. The getter therefore never hands back
            ' Nothing.
            If mGameStats Is Nothing Then mGameStats = New Global.RALROLIX.clsGameStatsList
            ' Assigning to the property name sets the Get's return value. It does not call the
            ' setter.
            clsGameStatsList = mGameStats
        End Get
        Set(ByVal oGameStats As Global.RALROLIX.clsGameStatsList)
            ' Stores the reference it is given with no copy, so changes made through the caller's
            ' reference show up in this player's list too.
            mGameStats = oGameStats
        End Set
    End Property

    ''' <summary>
    ''' Returns a file name relative to the players graphics folder, as clsTeam.GetOwnerPhoto does
    ''' for owners: a file named after the player first (.png before .jpg), then the stored photo
    ''' in the fac subfolder (a stored path already under fac/ is kept), then default.png.
    ''' </summary>
    Public Function GetPhoto() As String
        ' Same lookup as GetNonPlayerPhoto, but under the players folder. The result is relative
        ' to this path, not a full path.
        Dim sPath As String = My.Application.Info.DirectoryPath & "/app/disk/graphics/players/"
        ' For example, FirstName " Pk" and LastName "Qr St" join to " pk_qr st". The trim removes
        ' the leading space, and the replace gives "pk_qr_st".
        Dim sName As String = Replace(Trim(LCase(FirstName & "_" & LastName)), " ", "_")
        Dim sFac As String = Trim(Photo)
        ' After this line sFac always starts with "fac/", so the last branch returns a name inside
        ' that subfolder's path.
        If Not sFac.StartsWith("fac/") Then sFac = "fac/" & sFac
        ' The .png is tested first, so when both extensions exist for the same name, the .jpg is
        ' never chosen.
        If Dir(sPath & sName & ".png") <> "" Then
            GetPhoto = sName & ".png"
        ElseIf Dir(sPath & sName & ".jpg") <> "" Then
            GetPhoto = sName & ".jpg"
        ElseIf Dir(sPath & sFac) = "" Then
            GetPhoto = "default.png"
        Else
            GetPhoto = sFac
        End If
    End Function

    Public Function GetFirstName() As String
        GetFirstName = FirstName
    End Function

    Public Sub SetFirstName(ByVal sFirstName As String)
        FirstName = sFirstName
    End Sub

    Public Function GetLastName() As String
        GetLastName = LastName
    End Function

    Public Sub SetLastName(ByVal sLastName As String)
        LastName = sLastName
    End Sub

    Public Sub SetPhoto(ByVal sPhoto As String)
        ' Stores the raw value. The fac/ prefix is added only when GetPhoto reads it, so the
        ' stored text may have it or not.
        Photo = sPhoto
    End Sub

    Public Function GetUniqueID() As String
        GetUniqueID = UniqueID
    End Function

    Public Sub SetUniqueID(ByVal sUniqueID As String)
        UniqueID = sUniqueID
    End Sub

    Public Function GetExperience(ByVal iIndex As Integer) As Integer
        GetExperience = Experience(iIndex)
    End Function

    Public Sub SetExperience(ByVal iExperience As Integer, ByVal iIndex As Integer)
        Experience(iIndex) = iExperience
    End Sub

    Public Function GetDisplayHeight() As String
        GetDisplayHeight = DisplayHeight
    End Function

    Public Sub SetDisplayHeight(ByVal sDisplayHeight As String)
        DisplayHeight = sDisplayHeight
    End Sub

    Public Function GetCollege() As String
        GetCollege = College
    End Function

    Public Sub SetCollege(ByVal sCollege As String)
        College = sCollege
    End Sub

    ''' <summary>
    ''' Valid indexes are 0 to 4, the same as for GetScoutedPotential below.
    ''' </summary>
    Public Function GetScoutedCredits(ByVal iIndex As Integer) As Integer
        GetScoutedCredits = ScoutedCredits(iIndex)
    End Function

    Public Sub SetScoutedCredits(ByVal iScoutedCredits As Integer, ByVal iIndex As Integer)
        ScoutedCredits(iIndex) = iScoutedCredits
    End Sub

    Public Function GetScoutedPotential(ByVal iIndex As Integer) As Integer
        GetScoutedPotential = ScoutedPotential(iIndex)
    End Function

    Public Sub SetScoutedPotential(ByVal iScoutedPotential As Integer, ByVal iIndex As Integer)
        ScoutedPotential(iIndex) = iScoutedPotential
    End Sub

    ''' <summary>
    ''' This and the other Pref and Loc accessors accept indexes 0 to 2 only. A rating index of 3 or
    ''' 4 throws here.
    ''' </summary>
    Public Function GetPrefPass(ByVal iIndex As Integer) As Integer
        GetPrefPass = PrefPass(iIndex)
    End Function

    Public Sub SetPrefPass(ByVal iPrefPass As Integer, ByVal iIndex As Integer)
        PrefPass(iIndex) = iPrefPass
    End Sub

    Public Function GetPrefDriveKick(ByVal iIndex As Integer) As Integer
        GetPrefDriveKick = PrefDriveKick(iIndex)
    End Function

    Public Sub SetPrefDriveKick(ByVal iPrefDriveKick As Integer, ByVal iIndex As Integer)
        PrefDriveKick(iIndex) = iPrefDriveKick
    End Sub

    Public Function GetPrefDriveShot(ByVal iIndex As Integer) As Integer
        GetPrefDriveShot = PrefDriveShot(iIndex)
    End Function

    Public Sub SetPrefDriveShot(ByVal iPrefDriveShot As Integer, ByVal iIndex As Integer)
        PrefDriveShot(iIndex) = iPrefDriveShot
    End Sub

    Public Function GetPrefPullUp(ByVal iIndex As Integer) As Integer
        GetPrefPullUp = PrefPullUp(iIndex)
    End Function

    Public Sub SetPrefPullUp(ByVal iPrefPullUp As Integer, ByVal iIndex As Integer)
        PrefPullUp(iIndex) = iPrefPullUp
    End Sub

    Public Function GetPrefCS(ByVal iIndex As Integer) As Integer
        GetPrefCS = PrefCS(iIndex)
    End Function

    Public Sub SetPrefCS(ByVal iPrefCS As Integer, ByVal iIndex As Integer)
        PrefCS(iIndex) = iPrefCS
    End Sub

    Public Function GetPrefPostUp(ByVal iIndex As Integer) As Integer
        GetPrefPostUp = PrefPostUp(iIndex)
    End Function

    Public Sub SetPrefPostUp(ByVal iPrefPostUp As Integer, ByVal iIndex As Integer)
        PrefPostUp(iIndex) = iPrefPostUp
    End Sub

    Public Function GetLocPaint(ByVal iIndex As Integer) As Integer
        GetLocPaint = LocPaint(iIndex)
    End Function

    Public Sub SetLocPaint(ByVal iLocPaint As Integer, ByVal iIndex As Integer)
        LocPaint(iIndex) = iLocPaint
    End Sub

    Public Function GetLocMidrange(ByVal iIndex As Integer) As Integer
        GetLocMidrange = LocMidrange(iIndex)
    End Function

    Public Sub SetLocMidrange(ByVal iLocMidrange As Integer, ByVal iIndex As Integer)
        LocMidrange(iIndex) = iLocMidrange
    End Sub

    Public Function GetLocCorner(ByVal iIndex As Integer) As Integer
        GetLocCorner = LocCorner(iIndex)
    End Function

    Public Sub SetLocCorner(ByVal iLocCorner As Integer, ByVal iIndex As Integer)
        LocCorner(iIndex) = iLocCorner
    End Sub

    Public Function GetLocATB(ByVal iIndex As Integer) As Integer
        GetLocATB = LocATB(iIndex)
    End Function

    Public Sub SetLocATB(ByVal iLocATB As Integer, ByVal iIndex As Integer)
        LocATB(iIndex) = iLocATB
    End Sub

    ''' <summary>
    ''' This and every rating accessor down to SetFT accept indexes 0 to 4 and read or write exactly
    ''' one slot.
    ''' </summary>
    Public Function GetScoring(ByVal iIndex As Integer) As Integer
        GetScoring = Scoring(iIndex)
    End Function

    Public Sub SetScoring(ByVal iScoring As Integer, ByVal iIndex As Integer)
        Scoring(iIndex) = iScoring
    End Sub

    Public Function GetPassing(ByVal iIndex As Integer) As Integer
        GetPassing = Passing(iIndex)
    End Function

    Public Sub SetPassing(ByVal iPassing As Integer, ByVal iIndex As Integer)
        Passing(iIndex) = iPassing
    End Sub

    Public Function GetHandling(ByVal iIndex As Integer) As Integer
        GetHandling = Handling(iIndex)
    End Function

    Public Sub SetHandling(ByVal iHandling As Integer, ByVal iIndex As Integer)
        Handling(iIndex) = iHandling
    End Sub

    Public Function GetOReb(ByVal iIndex As Integer) As Integer
        GetOReb = OReb(iIndex)
    End Function

    Public Sub SetOReb(ByVal iOReb As Integer, ByVal iIndex As Integer)
        OReb(iIndex) = iOReb
    End Sub

    Public Function GetDReb(ByVal iIndex As Integer) As Integer
        GetDReb = DReb(iIndex)
    End Function

    Public Sub SetDReb(ByVal iDReb As Integer, ByVal iIndex As Integer)
        DReb(iIndex) = iDReb
    End Sub

    Public Function GetBlock(ByVal iIndex As Integer) As Integer
        GetBlock = Block(iIndex)
    End Function

    Public Sub SetBlock(ByVal iBlock As Integer, ByVal iIndex As Integer)
        Block(iIndex) = iBlock
    End Sub

    Public Function GetSteal(ByVal iIndex As Integer) As Integer
        GetSteal = Steal(iIndex)
    End Function

    Public Sub SetSteal(ByVal iSteal As Integer, ByVal iIndex As Integer)
        Steal(iIndex) = iSteal
    End Sub

    Public Function GetDefender(ByVal iIndex As Integer) As Integer
        GetDefender = Defender(iIndex)
    End Function

    Public Sub SetDefender(ByVal iDefender As Integer, ByVal iIndex As Integer)
        Defender(iIndex) = iDefender
    End Sub

    Public Function GetDiscipline(ByVal iIndex As Integer) As Integer
        GetDiscipline = Discipline(iIndex)
    End Function

    Public Sub SetDiscipline(ByVal iDiscipline As Integer, ByVal iIndex As Integer)
        Discipline(iIndex) = iDiscipline
    End Sub

    Public Function GetDrawFoul(ByVal iIndex As Integer) As Integer
        GetDrawFoul = DrawFoul(iIndex)
    End Function

    Public Sub SetDrawFoul(ByVal iDrawFoul As Integer, ByVal iIndex As Integer)
        DrawFoul(iIndex) = iDrawFoul
    End Sub

    Public Function GetBballIQ(ByVal iIndex As Integer) As Integer
        GetBballIQ = BballIQ(iIndex)
    End Function

    Public Sub SetBballIQ(ByVal iBballIQ As Integer, ByVal iIndex As Integer)
        BballIQ(iIndex) = iBballIQ
    End Sub

    Public Function GetFG_RA(ByVal iIndex As Integer) As Integer
        GetFG_RA = FG_RA(iIndex)
    End Function

    Public Sub SetFG_RA(ByVal iFG_RA As Integer, ByVal iIndex As Integer)
        FG_RA(iIndex) = iFG_RA
    End Sub

    Public Function GetFG_ITP(ByVal iIndex As Integer) As Integer
        GetFG_ITP = FG_ITP(iIndex)
    End Function

    Public Sub SetFG_ITP(ByVal iFG_ITP As Integer, ByVal iIndex As Integer)
        FG_ITP(iIndex) = iFG_ITP
    End Sub

    Public Function GetFG_MID(ByVal iIndex As Integer) As Integer
        GetFG_MID = FG_MID(iIndex)
    End Function

    Public Sub SetFG_MID(ByVal iFG_MID As Integer, ByVal iIndex As Integer)
        FG_MID(iIndex) = iFG_MID
    End Sub

    Public Function GetFG_COR(ByVal iIndex As Integer) As Integer
        GetFG_COR = FG_COR(iIndex)
    End Function

    Public Sub SetFG_COR(ByVal iFG_COR As Integer, ByVal iIndex As Integer)
        FG_COR(iIndex) = iFG_COR
    End Sub

    Public Function GetFG_ATB(ByVal iIndex As Integer) As Integer
        GetFG_ATB = FG_ATB(iIndex)
    End Function

    Public Sub SetFG_ATB(ByVal iFG_ATB As Integer, ByVal iIndex As Integer)
        FG_ATB(iIndex) = iFG_ATB
    End Sub

    Public Function GetFT(ByVal iIndex As Integer) As Integer
        GetFT = FT(iIndex)
    End Function

    Public Sub SetFT(ByVal iFT As Integer, ByVal iIndex As Integer)
        FT(iIndex) = iFT
    End Sub

    ''' <summary>
    ''' Valid indexes are 0 to 7. The array is not tied to ContractYears, so slots beyond the
    ''' contract length keep whatever was last set.
    ''' </summary>
    Public Function GetContractYear(ByVal iIndex As Integer) As Integer
        GetContractYear = ContractYear(iIndex)
    End Function

    Public Sub SetContractYear(ByVal iContractYear As Integer, ByVal iIndex As Integer)
        ContractYear(iIndex) = iContractYear
    End Sub

    ''' <summary>
    ''' Takes the same 0 to 7 range as GetContractYear, and reads OptionType independently of it.
    ''' </summary>
    Public Function GetOptionType(ByVal iIndex As Integer) As Integer
        GetOptionType = OptionType(iIndex)
    End Function

    Public Sub SetOptionType(ByVal iOptionType As Integer, ByVal iIndex As Integer)
        OptionType(iIndex) = iOptionType
    End Sub

End Class
