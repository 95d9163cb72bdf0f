Option Strict Off
Option Explicit On
''' <summary>
''' The league's settings and running state (one instance, the global League). SaveName(0) is
''' the save's base name; GetSaveName without an index reads it.
''' </summary>
Public Class clsLeague
    ''' <summary>
    ''' Public fields are read and written directly by callers. The private arrays and strings below
    ''' are reached only through their Get/Set pairs. Until something assigns them, Integer fields
    ''' hold 0 and Boolean fields hold False.
    ''' </summary>
    Public GameType As Integer
    ''' <summary>
    ''' Arrays are declared by their upper bound, so LeagueName(3) has four slots, 0 to 3. An index
    ''' outside that range makes the accessor throw IndexOutOfRangeException instead of returning a
    ''' default.
    ''' </summary>
    Private LeagueName(3) As String
    Private SaveName(3) As String
    ''' <summary>
    ''' ConfName has twelve slots (0 to 11) and DivName has thirteen (0 to 12). This class does not
    ''' tie either count to NumDivisions or NumTeams.
    ''' </summary>
    Private ConfName(11) As String
    Private DivName(12) As String
    Private ChampName(4) As String
    Private DDSCBPath As String
    ''' <summary>
    ''' This class never changes or checks these counters and ids. Keeping them current is up to the
    ''' callers.
    ''' </summary>
    Public TotalPIDs As Integer
    Public TotalOIDs As Integer
    Public TotalGames As Integer
    Public SeasonID As Integer
    Public GameDate As Integer
    Public TeamLoaded As Integer
    Public LeagueLoaded As Integer
    Public NumDivisions As Integer
    Public NumTeams As Integer
    Public FinanceModel As Integer
    Public SalaryCap As Integer
    Public LuxuryCap As Integer
    Private PlayoffType As String
    Public LocalMode As Boolean
    Public InitialDraft As Boolean
    Public NinetyDayRule As Boolean
    Public SixtyDayRule As Boolean
    Public ThirtyDayRule As Boolean
    Public ConsecutivePicksRule As Boolean
    Public UseOutsideRookies As Boolean
    Public SimReminder As Boolean
    Public StopOnInjury As Boolean
    Public StopOnEmail As Boolean
    Public OutputPBP As Boolean
    Public AutoSim As Boolean
    Public AutoDepth As Boolean
    Public AutoManage As Boolean
    Public AutoOffseason As Boolean
    Public AutoSave As Boolean
    Public UseForeign As Boolean
    Public UseHighSchool As Boolean
    Public IsMPLeague As Boolean
    Public ThreePointDone As Boolean
    Public DunkDone As Boolean
    Public RookieGameDone As Boolean
    Public ASGDone As Boolean
    Public LastHTML As Integer
    Public CanBeFired As Boolean
    Public IgnoreForeign As Boolean
    Public UseInteraction As Boolean
    Public UseInflation As Boolean
    Public RandomTraits As Boolean
    Public RatingMode As Integer
    Public DynamicRatings As Boolean
    Public Historical As Boolean
    Public MakeGameLogs As Boolean
    Public RandomDraftClass As Boolean
    Public InjuryFactor As Integer
    Public ThreeFactor As Integer
    Public PaceAdjustment As Integer
    Public ShowPriorSimDay As Boolean
    Public SimStyle As Integer
    Public LotteryType As Integer
    Public AllowSummerInjuries As Boolean
    Public IgnoreMilestones As Boolean
    Public DisableTrades As Boolean
    ''' <summary>
    ''' The four FTP strings are stored exactly as passed to their setters, without trimming or
    ''' checking, and the getters return them unchanged.
    ''' </summary>
    Private FTPSite As String
    Private FTPUser As String
    Private FTPPath As String
    Private FTPPassword As String
    ''' <summary>
    ''' Four slots, 0 to 3, indexed directly by GetLeagueLogoPath and SetLeagueLogoPath.
    ''' </summary>
    Private LeagueLogoPath(3) As String
    Private LogoPath As String
    Private CourtPath As String
    Private PhotoPath As String
    Private NonPlayerPhotoPath As String
    Private OwnerPhotoPath As String
    Private JerseyPath As String
    ''' <summary>
    ''' LeagueMin and LeagueMax each have eleven slots, 0 to 10. Their getters cap a high index at
    ''' 10, but their setters use the index as given.
    ''' </summary>
    Private LeagueMin(10) As Integer
    Private LeagueMax(10) As Integer
    ''' <summary>
    ''' Thirty-three slots, 0 to 32. GetRookie and SetRookie use the index as given, with no
    ''' clamping.
    ''' </summary>
    Private Rookie(32) As Integer

    Public Function GetLeagueName(ByVal iIndex As Integer) As String
        GetLeagueName = LeagueName(iIndex)
    End Function

    ''' <summary>
    ''' Every indexed setter in this class takes the value first and the index second, so
    ''' SetLeagueName("X", 2) writes slot 2.
    ''' </summary>
    Public Sub SetLeagueName(ByVal sLeagueName As String, ByVal iIndex As Integer)
        LeagueName(iIndex) = sLeagueName
    End Sub

    Public Function GetSaveName(Optional ByVal iIndex As Integer = 0) As String
        GetSaveName = SaveName(iIndex)
    End Function

    ''' <summary>
    ''' Unlike GetSaveName, this setter has no default index, so writing the base name needs an
    ''' explicit 0.
    ''' </summary>
    Public Sub SetSaveName(ByVal sSaveName As String, ByVal iIndex As Integer)
        SaveName(iIndex) = sSaveName
    End Sub

    Public Function GetConfName(ByVal iIndex As Integer) As String
        GetConfName = ConfName(iIndex)
    End Function

    Public Sub SetConfName(ByVal sConfName As String, ByVal iIndex As Integer)
        ConfName(iIndex) = sConfName
    End Sub

    Public Function GetDivName(ByVal iIndex As Integer) As String
        GetDivName = DivName(iIndex)
    End Function

    Public Sub SetDivName(ByVal sDivName As String, ByVal iIndex As Integer)
        DivName(iIndex) = sDivName
    End Sub

    Public Function GetChampName(ByVal iIndex As Integer) As String
        GetChampName = ChampName(iIndex)
    End Function

    Public Sub SetChampName(ByVal sChampName As String, ByVal iIndex As Integer)
        ChampName(iIndex) = sChampName
    End Sub

    Public Function GetDDSCBPath() As String
        GetDDSCBPath = DDSCBPath
    End Function

    Public Sub SetDDSCBPath(ByVal sDDSCBPath As String)
        DDSCBPath = sDDSCBPath
    End Sub

    Public Function GetPlayoffType() As String
        GetPlayoffType = PlayoffType
    End Function

    Public Sub SetPlayoffType(ByVal sPlayoffType As String)
        PlayoffType = sPlayoffType
    End Sub

    Public Function GetFTPSite() As String
        GetFTPSite = FTPSite
    End Function

    Public Sub SetFTPSite(ByVal sFTPSite As String)
        FTPSite = sFTPSite
    End Sub

    Public Function GetFTPUser() As String
        GetFTPUser = FTPUser
    End Function

    Public Sub SetFTPUser(ByVal sFTPUser As String)
        FTPUser = sFTPUser
    End Sub

    Public Function GetFTPPath() As String
        GetFTPPath = FTPPath
    End Function

    Public Sub SetFTPPath(ByVal sFTPPath As String)
        FTPPath = sFTPPath
    End Sub

    Public Function GetFTPPassword() As String
        GetFTPPassword = FTPPassword
    End Function

    Public Sub SetFTPPassword(ByVal sFTPPassword As String)
        FTPPassword = sFTPPassword
    End Sub

    Public Function GetLeagueLogoPath(ByVal iIndex As Integer) As String
        GetLeagueLogoPath = LeagueLogoPath(iIndex)
    End Function

    Public Sub SetLeagueLogoPath(ByVal sLeagueLogoPath As String, ByVal iIndex As Integer)
        LeagueLogoPath(iIndex) = sLeagueLogoPath
    End Sub

    Public Function GetLogoPath() As String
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

    Public Function GetPhotoPath() As String
        GetPhotoPath = PhotoPath
    End Function

    Public Sub SetPhotoPath(ByVal sPhotoPath As String)
        PhotoPath = sPhotoPath
    End Sub

    Public Function GetNonPlayerPhotoPath() As String
        GetNonPlayerPhotoPath = NonPlayerPhotoPath
    End Function

    Public Sub SetNonPlayerPhotoPath(ByVal sNonPlayerPhotoPath As String)
        NonPlayerPhotoPath = sNonPlayerPhotoPath
    End Sub

    Public Function GetOwnerPhotoPath() As String
        GetOwnerPhotoPath = OwnerPhotoPath
    End Function

    Public Sub SetOwnerPhotoPath(ByVal sOwnerPhotoPath As String)
        OwnerPhotoPath = sOwnerPhotoPath
    End Sub

    Public Function GetJerseyPath() As String
        GetJerseyPath = JerseyPath
    End Function

    Public Sub SetJerseyPath(ByVal sJerseyPath As String)
        JerseyPath = sJerseyPath
    End Sub

    ''' <summary>The minimum salary for iIndex years of experience; slot 10 holds 10 years and more.</summary>
    Public Function GetLeagueMin(ByVal iIndex As Integer) As Integer
        ' Math.Min caps only the top of the range. GetLeagueMin(14) reads slot 10 and
        ' GetLeagueMin(3) reads slot 3, while a negative index passes through and throws.
        GetLeagueMin = LeagueMin(Math.Min(iIndex, 10))
    End Function

    Public Sub SetLeagueMin(ByVal iLeagueMin As Integer, ByVal iIndex As Integer)
        ' There is no clamp here, so SetLeagueMin(v, 12) throws instead of updating slot 10. The
        ' value for long careers must be written at index 10.
        LeagueMin(iIndex) = iLeagueMin
    End Sub

    Public Function GetLeagueMax(ByVal iIndex As Integer) As Integer
        ' Uses the same upper cap as GetLeagueMin, so GetLeagueMax(15) returns LeagueMax(10) and
        ' GetLeagueMax(4) returns LeagueMax(4).
        GetLeagueMax = LeagueMax(Math.Min(iIndex, 10))
    End Function

    Public Sub SetLeagueMax(ByVal iLeagueMax As Integer, ByVal iIndex As Integer)
        ' Like SetLeagueMin, this writes only slots 0 to 10 and throws for any index above 10.
        LeagueMax(iIndex) = iLeagueMax
    End Sub

    Public Function GetRookie(ByVal iIndex As Integer) As Integer
        GetRookie = Rookie(iIndex)
    End Function

    Public Sub SetRookie(ByVal iRookie As Integer, ByVal iIndex As Integer)
        ' Writes the given slot directly, so a call with index 33 or more throws rather than
        ' growing the array.
        Rookie(iIndex) = iRookie
    End Sub

End Class
