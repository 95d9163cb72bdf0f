Option Strict Off
Option Explicit On
''' <summary>
''' One free agent's demands and the offers of each team (0 to 136) per contract year (0 to 7).
''' </summary>
Public Class clsFA
    ''' <summary>
    ''' The demand and timing fields are public and unchecked; only the per-team tables below go
    ''' through accessors.
    ''' </summary>
    Public PlayerID As Integer
    Public BestOffer As Integer
    Public SalaryDemand As Integer
    Public YearsDemand As Integer
    Public RFADaysLeft As Integer
    Public DaysAvailable As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so each offer table holds 137 team rows (0 to 136) by 8 year
    ''' columns (0 to 7), every cell 0 until set.
    ''' </summary>
    Private SalaryOffer(136, 7) As Integer
    Private OptionOffer(136, 7) As Integer
    ''' <summary>
    ''' The per-team totals are stored apart from the offer table, and nothing here recomputes
    ''' TotalSalary, AvgSalary or SalaryYears when an offer changes. They change only through their
    ''' own setters.
    ''' </summary>
    Private TotalSalary(136) As Integer
    Private AvgSalary(136) As Integer
    Private SalaryYears(136) As Integer
    Private WillPlayFor(136) As Integer
    ''' <summary>
    ''' Exception and HadMeeting start False for every team.
    ''' </summary>
    Private Exception(136) As Boolean
    Private HadMeeting(136) As Boolean
    Private PitchMade(136) As Integer

    ''' <summary>
    ''' A team or year outside the array bounds throws IndexOutOfRangeException rather than
    ''' returning 0.
    ''' </summary>
    Public Function GetSalaryOffer(ByVal iTeam As Integer, ByVal iYear As Integer) As Integer
        GetSalaryOffer = SalaryOffer(iTeam, iYear)
    End Function

    ''' <summary>
    ''' The value comes first, then team and year, which differs from the getter's order. For
    ''' example, SetSalaryOffer(500, 3, 0) stores 500 as team 3's offer for year column 0.
    ''' </summary>
    Public Sub SetSalaryOffer(ByVal iSalaryOffer As Integer, ByVal iTeam As Integer, ByVal iYear As Integer)
        SalaryOffer(iTeam, iYear) = iSalaryOffer
    End Sub

    Public Function GetOptionOffer(ByVal iTeam As Integer, ByVal iYear As Integer) As Integer
        GetOptionOffer = OptionOffer(iTeam, iYear)
    End Function

    Public Sub SetOptionOffer(ByVal iOptionOffer As Integer, ByVal iTeam As Integer, ByVal iYear As Integer)
        OptionOffer(iTeam, iYear) = iOptionOffer
    End Sub

    ''' <summary>
    ''' iIndex is a team number from 0 to 136, and any other value throws IndexOutOfRangeException.
    ''' </summary>
    Public Function GetTotalSalary(ByVal iIndex As Integer) As Integer
        GetTotalSalary = TotalSalary(iIndex)
    End Function

    ''' <summary>
    ''' Every per-team setter takes the value before the index. SetTotalSalary(900, 12) stores 900
    ''' for team 12.
    ''' </summary>
    Public Sub SetTotalSalary(ByVal iTotalSalary As Integer, ByVal iIndex As Integer)
        TotalSalary(iIndex) = iTotalSalary
    End Sub

    Public Function GetAvgSalary(ByVal iIndex As Integer) As Integer
        GetAvgSalary = AvgSalary(iIndex)
    End Function

    Public Sub SetAvgSalary(ByVal iAvgSalary As Integer, ByVal iIndex As Integer)
        AvgSalary(iIndex) = iAvgSalary
    End Sub

    Public Function GetSalaryYears(ByVal iIndex As Integer) As Integer
        GetSalaryYears = SalaryYears(iIndex)
    End Function

    Public Sub SetSalaryYears(ByVal iSalaryYears As Integer, ByVal iIndex As Integer)
        SalaryYears(iIndex) = iSalaryYears
    End Sub

    Public Function GetWillPlayFor(ByVal iIndex As Integer) As Integer
        GetWillPlayFor = WillPlayFor(iIndex)
    End Function

    Public Sub SetWillPlayFor(ByVal iWillPlayFor As Integer, ByVal iIndex As Integer)
        WillPlayFor(iIndex) = iWillPlayFor
    End Sub

    Public Function GetException(ByVal iIndex As Integer) As Boolean
        GetException = Exception(iIndex)
    End Function

    Public Sub SetException(ByVal bException As Boolean, ByVal iIndex As Integer)
        Exception(iIndex) = bException
    End Sub

    Public Function GetHadMeeting(ByVal iIndex As Integer) As Boolean
        GetHadMeeting = HadMeeting(iIndex)
    End Function

    Public Sub SetHadMeeting(ByVal bHadMeeting As Boolean, ByVal iIndex As Integer)
        HadMeeting(iIndex) = bHadMeeting
    End Sub

    Public Function GetPitchMade(ByVal iIndex As Integer) As Integer
        GetPitchMade = PitchMade(iIndex)
    End Function

    Public Sub SetPitchMade(ByVal iPitchMade As Integer, ByVal iIndex As Integer)
        PitchMade(iIndex) = iPitchMade
    End Sub

End Class
