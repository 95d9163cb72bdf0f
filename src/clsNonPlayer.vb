Option Strict Off
Option Explicit On
''' <summary>
''' One coach, GM or owner-side staff record, field for field after NonPlayer_Input. The Eval,
''' DevPlayer and Strategy getters and setters default to slot 1 when no index is given.
''' </summary>
Public Class clsNonPlayer
    ''' <summary>
    ''' Public fields are used directly. The private names, records and arrays below go through
    ''' Get/Set pairs whose setters take the value before the index.
    ''' </summary>
    Public NonPlayerID As Integer
    Public UniqueNPID As Integer
    Public TeamID As Integer
    Public Country As Integer
    Public Destiny As Integer
    Public CoachLevel As Integer
    ''' <summary>
    ''' Kept as given. Only GetNPPassword and SetNPPassword touch it, and nothing in this class
    ''' compares or changes it.
    ''' </summary>
    Private NPPassword As String
    Public IsGM As Boolean
    Public IsCoach As Boolean
    Private FirstName As String
    Private LastName As String
    Private NonPlayerPhoto As String
    Public CoachStyle As Integer
    Public Gender As Integer
    Public Age As Integer
    ''' <summary>
    ''' Experience, Wins, Losses, Playoffs and Titles each have four slots, 0 to 3. Their getters
    ''' and setters have no default index, and an index above 3 throws IndexOutOfRangeException.
    ''' </summary>
    Private Experience(3) As Integer
    Private Wins(3) As Integer
    Private Losses(3) As Integer
    Private Playoffs(3) As Integer
    Private Titles(3) As Integer
    Public GMExperience As Integer
    Public GMWinSeasons As Integer
    Public GMPlayoffs As Integer
    Public GMTitles As Integer
    Public ContractYears As Integer
    ''' <summary>
    ''' Eight slots, 0 to 7. ContractYears is a separate field, and this class does not keep it in
    ''' step with how many slots hold values.
    ''' </summary>
    Private ContractYear(7) As Integer
    Public Attitude As Integer
    Public FireRating As Integer
    ''' <summary>
    ''' A property rather than a field, so that usermenu's IsHuman() form reads it too.
    ''' </summary>
    Public Property IsHuman As Boolean
    Public Personality As Integer
    Public Greed As Integer
    ''' <summary>
    ''' EvalOff, EvalDef, EvalPot, DevPlayer and Strategy each have three slots, 0 to 2. Slots 0 and
    ''' 2 are reached only when the caller passes the index explicitly.
    ''' </summary>
    Private EvalOff(2) As Integer
    Private EvalDef(2) As Integer
    Private EvalPot(2) As Integer
    Private DevPlayer(2) As Integer
    Private Strategy(2) As Integer
    Public Rotation As Integer
    Public PlayerPref As Integer
    Public FullCtD As Integer
    Public ZoneD As Integer
    Public DefIntesity As Integer
    Public CrashDefReb As Integer
    Public CrashOffReb As Integer
    Public OffPace As Integer
    ''' <summary>
    ''' These five arrays have 137 slots each, 0 to 136. Each is read and written through its own
    ''' pair, so setting one array's slot leaves the same slot in the other four unchanged.
    ''' </summary>
    Private CurrentDemand(136) As Integer
    Private MinimumAccepting(136) As Integer
    Private YearsDemand(136) As Integer
    Private MinimumYears(136) As Integer
    Private ChancesLeft(136) As Integer

    ''' <summary>
    ''' Returns a file name relative to the nonplayers graphics folder, as clsTeam.GetOwnerPhoto
    ''' does for owners: a file named after the person first (.png before .jpg), then the stored
    ''' photo in the fac subfolder (a stored path already under fac/ is kept), then default.png.
    ''' </summary>
    Public Function GetNonPlayerPhoto() As String
        ' The application folder plus a fixed relative folder. Every Dir test below looks for a
        ' file under this path.
        Dim sPath As String = My.Application.Info.DirectoryPath & "/app/disk/graphics/nonplayers/"
        ' Lower-cases the joined name, trims only its outer ends, then turns every space into an
        ' underscore. For example, FirstName "Xa " and LastName "Yb Zc" join to "xa _yb zc" and
        ' become "xa__yb_zc".
        Dim sName As String = Replace(Trim(LCase(FirstName & "_" & LastName)), " ", "_")
        Dim sFac As String = Trim(NonPlayerPhoto)
        ' The prefix test is case-sensitive. A stored "fac/a.png" is kept as it is, while "a.png"
        ' becomes "fac/a.png".
        If Not sFac.StartsWith("fac/") Then sFac = "fac/" & sFac
        ' Dir returns an empty string when no file matches, so each branch falls through to the
        ' next candidate. A .png named after the person wins over a .jpg with the same name.
        If Dir(sPath & sName & ".png") <> "" Then
            GetNonPlayerPhoto = sName & ".png"
        ElseIf Dir(sPath & sName & ".jpg") <> "" Then
            GetNonPlayerPhoto = sName & ".jpg"
        ElseIf Dir(sPath & sFac) = "" Then
            GetNonPlayerPhoto = "default.png"
        Else
            GetNonPlayerPhoto = sFac
        End If
    End Function

    Public Function GetNPPassword() As String
        GetNPPassword = NPPassword
    End Function

    Public Sub SetNPPassword(ByVal sNPPassword As String)
        NPPassword = sNPPassword
    End Sub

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

    Public Sub SetNonPlayerPhoto(ByVal sNonPlayerPhoto As String)
        ' Stores the raw value. The fac/ prefix is added only when GetNonPlayerPhoto reads it, so
        ' the stored text may have it or not.
        NonPlayerPhoto = sNonPlayerPhoto
    End Sub

    Public Function GetExperience(ByVal iIndex As Integer) As Integer
        GetExperience = Experience(iIndex)
    End Function

    Public Sub SetExperience(ByVal iExperience As Integer, ByVal iIndex As Integer)
        Experience(iIndex) = iExperience
    End Sub

    Public Function GetWins(ByVal iIndex As Integer) As Integer
        GetWins = Wins(iIndex)
    End Function

    Public Sub SetWins(ByVal iWins As Integer, ByVal iIndex As Integer)
        Wins(iIndex) = iWins
    End Sub

    Public Function GetLosses(ByVal iIndex As Integer) As Integer
        GetLosses = Losses(iIndex)
    End Function

    Public Sub SetLosses(ByVal iLosses As Integer, ByVal iIndex As Integer)
        Losses(iIndex) = iLosses
    End Sub

    Public Function GetPlayoffs(ByVal iIndex As Integer) As Integer
        GetPlayoffs = Playoffs(iIndex)
    End Function

    Public Sub SetPlayoffs(ByVal iPlayoffs As Integer, ByVal iIndex As Integer)
        Playoffs(iIndex) = iPlayoffs
    End Sub

    Public Function GetTitles(ByVal iIndex As Integer) As Integer
        GetTitles = Titles(iIndex)
    End Function

    Public Sub SetTitles(ByVal iTitles As Integer, ByVal iIndex As Integer)
        Titles(iIndex) = iTitles
    End Sub

    Public Function GetContractYear(ByVal iIndex As Integer) As Integer
        GetContractYear = ContractYear(iIndex)
    End Function

    Public Sub SetContractYear(ByVal iContractYear As Integer, ByVal iIndex As Integer)
        ContractYear(iIndex) = iContractYear
    End Sub

    Public Function GetEvalOff(Optional ByVal iIndex As Integer = 1) As Integer
        GetEvalOff = EvalOff(iIndex)
    End Function

    ''' <summary>
    ''' The optional index comes last, so SetEvalOff(v) writes slot 1, just as GetEvalOff() reads
    ''' it.
    ''' </summary>
    Public Sub SetEvalOff(ByVal iEvalOff As Integer, Optional ByVal iIndex As Integer = 1)
        EvalOff(iIndex) = iEvalOff
    End Sub

    Public Function GetEvalDef(Optional ByVal iIndex As Integer = 1) As Integer
        GetEvalDef = EvalDef(iIndex)
    End Function

    Public Sub SetEvalDef(ByVal iEvalDef As Integer, Optional ByVal iIndex As Integer = 1)
        EvalDef(iIndex) = iEvalDef
    End Sub

    Public Function GetEvalPot(Optional ByVal iIndex As Integer = 1) As Integer
        GetEvalPot = EvalPot(iIndex)
    End Function

    Public Sub SetEvalPot(ByVal iEvalPot As Integer, Optional ByVal iIndex As Integer = 1)
        EvalPot(iIndex) = iEvalPot
    End Sub

    Public Function GetDevPlayer(Optional ByVal iIndex As Integer = 1) As Integer
        GetDevPlayer = DevPlayer(iIndex)
    End Function

    Public Sub SetDevPlayer(ByVal iDevPlayer As Integer, Optional ByVal iIndex As Integer = 1)
        DevPlayer(iIndex) = iDevPlayer
    End Sub

    Public Function GetStrategy(Optional ByVal iIndex As Integer = 1) As Integer
        GetStrategy = Strategy(iIndex)
    End Function

    Public Sub SetStrategy(ByVal iStrategy As Integer, Optional ByVal iIndex As Integer = 1)
        Strategy(iIndex) = iStrategy
    End Sub

    ''' <summary>
    ''' The index goes straight into the 137-slot array. Values from 0 to 136 work, and anything
    ''' else throws IndexOutOfRangeException.
    ''' </summary>
    Public Function GetCurrentDemand(ByVal iIndex As Integer) As Integer
        GetCurrentDemand = CurrentDemand(iIndex)
    End Function

    Public Sub SetCurrentDemand(ByVal iCurrentDemand As Integer, ByVal iIndex As Integer)
        CurrentDemand(iIndex) = iCurrentDemand
    End Sub

    Public Function GetMinimumAccepting(ByVal iIndex As Integer) As Integer
        GetMinimumAccepting = MinimumAccepting(iIndex)
    End Function

    Public Sub SetMinimumAccepting(ByVal iMinimumAccepting As Integer, ByVal iIndex As Integer)
        MinimumAccepting(iIndex) = iMinimumAccepting
    End Sub

    Public Function GetYearsDemand(ByVal iIndex As Integer) As Integer
        GetYearsDemand = YearsDemand(iIndex)
    End Function

    Public Sub SetYearsDemand(ByVal iYearsDemand As Integer, ByVal iIndex As Integer)
        YearsDemand(iIndex) = iYearsDemand
    End Sub

    Public Function GetMinimumYears(ByVal iIndex As Integer) As Integer
        GetMinimumYears = MinimumYears(iIndex)
    End Function

    Public Sub SetMinimumYears(ByVal iMinimumYears As Integer, ByVal iIndex As Integer)
        MinimumYears(iIndex) = iMinimumYears
    End Sub

    Public Function GetChancesLeft(ByVal iIndex As Integer) As Integer
        GetChancesLeft = ChancesLeft(iIndex)
    End Function

    Public Sub SetChancesLeft(ByVal iChancesLeft As Integer, ByVal iIndex As Integer)
        ChancesLeft(iIndex) = iChancesLeft
    End Sub

End Class
