Option Strict Off
Option Explicit On
''' <summary>
''' One draft prospect, field for field after Rookie_Input. The rating arrays have the same
''' bounds as clsPlayer, so a same-index copy between the two stays in range.
''' </summary>
Public Class clsRookie
    ''' <summary>
    ''' RookieID is the key that clsRookieList files the record under, as CStr(RookieID). Two
    ''' rookies with the same ID cannot both be added to one list, because the Collection rejects a
    ''' duplicate key.
    ''' </summary>
    Public RookieID As Integer
    Public Country As Integer
    Public Destiny As Integer
    ''' <summary>
    ''' The name, photo, height-text and college strings are private and are reached only through
    ''' the Get and Set pairs below. Until a setter runs, each one holds Nothing.
    ''' </summary>
    Private FirstName As String
    Private LastName As String
    Private Photo As String
    ''' <summary>
    ''' Rank and LastRank are plain Integers with no range check here. Both start at 0.
    ''' </summary>
    Public Rank As Integer
    Public LastRank As Integer
    ''' <summary>
    ''' The five Depth flags are independent Booleans, and all start as False. Nothing in this class
    ''' ties them to Position or to each other.
    ''' </summary>
    Public DepthPG As Boolean
    Public DepthSG As Boolean
    Public DepthSF As Boolean
    Public DepthPF As Boolean
    Public DepthC As Boolean
    Public Position As Integer
    Public Age As Integer
    Public Experience As Integer
    Public Height As Integer
    Public Weight As Integer
    ''' <summary>
    ''' DisplayHeight is text kept beside the Integer Height. This class never derives one from the
    ''' other, so the two match only when callers set both.
    ''' </summary>
    Private DisplayHeight As String
    Private College As String
    Public Consistency As Integer
    Public Greed As Integer
    Public Loyalty As Integer
    Public PlayForWinner As Integer
    Public PlayingTime As Integer
    Public Personality As Integer
    Public Durability As Integer
    Public WorkEthic As Integer
    Public DunkRate As Integer
    Public RARate As Integer
    ''' <summary>
    ''' Each Pref and Loc array is declared with upper bound 2, which gives three slots, indexes 0
    ''' to 2. An index of 3 or a negative index raises IndexOutOfRangeException in both the getter
    ''' and the setter.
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
    ''' The rating arrays from Scoring to FT are declared with upper bound 4, which gives five
    ''' slots, 0 to 4. For example, SetScoring(75, 4) stores 75 in the last slot, while
    ''' SetScoring(75, 5) raises IndexOutOfRangeException.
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
    Private BballIQ(4) As Integer
    Private FG_RA(4) As Integer
    Private FG_ITP(4) As Integer
    Private FG_MID(4) As Integer
    Private FG_COR(4) As Integer
    Private FG_ATB(4) As Integer
    Private FT(4) As Integer
    ''' <summary>
    ''' Credits starts at 0, and nothing in this class computes it from the rating arrays.
    ''' </summary>
    Public Credits As Integer
    ''' <summary>
    ''' The per-game and percentage fields are typed Object. Each holds Nothing until it is
    ''' assigned. Under Option Strict Off they accept any value and are converted late when read as
    ''' numbers.
    ''' </summary>
    Public PPG As Object
    Public RPG As Object
    Public APG As Object
    Public SPG As Object
    Public BPG As Object
    Public TOPG As Object
    Public MPG As Object
    Public FGAPG As Object
    Public FG3APG As Object
    Public FGPercent As Object
    Public FG3Percent As Object
    Public FTPercent As Object
    Public FPG As Object

    ''' <summary>
    ''' The photo the prospect keeps as a player: the stored name, without the fac/ prefix that
    ''' clsPlayer.GetPhoto adds.
    ''' </summary>
    Public Function GetEndPhoto() As String
        GetEndPhoto = Photo
    End Function

    Public Function GetFirstName() As String
        GetFirstName = FirstName
    End Function

    ''' <summary>
    ''' Each string setter stores the value exactly as given, with no trimming or checking. Passing
    ''' Nothing leaves the field as Nothing.
    ''' </summary>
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
        Photo = sPhoto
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
    ''' Every array accessor indexes its private array directly. A slot that was never set reads as
    ''' 0.
    ''' </summary>
    Public Function GetPrefPass(ByVal iIndex As Integer) As Integer
        GetPrefPass = PrefPass(iIndex)
    End Function

    ''' <summary>
    ''' Array setters take the value first and the index second. For example, SetPrefPass(40, 2)
    ''' writes 40 into slot 2, which is the last slot of this array.
    ''' </summary>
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
    ''' GetScoring(0) through GetScoring(4) are the only valid reads. Any other index raises an
    ''' exception instead of returning 0.
    ''' </summary>
    Public Function GetScoring(ByVal iIndex As Integer) As Integer
        GetScoring = Scoring(iIndex)
    End Function

    ''' <summary>
    ''' Like every rating setter, this one overwrites the slot rather than adding to it, so repeated
    ''' calls keep only the last value.
    ''' </summary>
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

    ''' <summary>
    ''' BballIQ has the same five-slot bounds as the other rating arrays.
    ''' </summary>
    Public Function GetBballIQ(ByVal iIndex As Integer) As Integer
        GetBballIQ = BballIQ(iIndex)
    End Function

    Public Sub SetBballIQ(ByVal iBballIQ As Integer, ByVal iIndex As Integer)
        BballIQ(iIndex) = iBballIQ
    End Sub

    Public Function GetFG_RA(ByVal iIndex As Integer) As Integer
        GetFG_RA = FG_RA(iIndex)
    End Function

    ''' <summary>
    ''' The FG arrays all share the 0 to 4 bounds. A copy loop over 0 to 4 therefore stays in range
    ''' for every one of them.
    ''' </summary>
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

    ''' <summary>
    ''' FT is the last of the five-slot arrays, so GetFT(0) through GetFT(4) are its valid reads.
    ''' </summary>
    Public Function GetFT(ByVal iIndex As Integer) As Integer
        GetFT = FT(iIndex)
    End Function

    ''' <summary>
    ''' SetFT(80, 0) fills the first slot. Slot 0 can be read and written like any other slot in
    ''' this class's arrays.
    ''' </summary>
    Public Sub SetFT(ByVal iFT As Integer, ByVal iIndex As Integer)
        FT(iIndex) = iFT
    End Sub

End Class
