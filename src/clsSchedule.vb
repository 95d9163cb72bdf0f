Option Strict Off
Option Explicit On
''' <summary>
''' One scheduled game. A HomeScore of 0 means the game has not been played yet.
''' </summary>
Public Class clsSchedule
    ''' <summary>
    ''' GameDate is a plain Integer. Nothing here checks that it matches the day number the game is
    ''' filed under in clsScheduleMasterList.
    ''' </summary>
    Public GameDate As Integer
    Public Home As Integer
    Public GameNo As Integer
    Public Visitor As Integer
    Public HomeScore As Integer
    Public VisitorScore As Integer
    Public Attendance As Integer
    Public POTG As Integer
    Public Promotion As Integer
    Public PlayWatch As Boolean
    ''' <summary>
    ''' Each High...Player field pairs with the value field on the line after it. The two are set
    ''' separately, and this class does nothing to keep them consistent.
    ''' </summary>
    Public HomeHighPointsPlayer As Integer
    Public HomeHighPoints As Integer
    Public HomeHighAssistsPlayer As Integer
    Public HomeHighAssists As Integer
    Public HomeHighReboundsPlayer As Integer
    Public HomeHighRebounds As Integer
    Public VisitorHighPointsPlayer As Integer
    Public VisitorHighPoints As Integer
    Public VisitorHighAssistsPlayer As Integer
    Public VisitorHighAssists As Integer
    Public VisitorHighReboundsPlayer As Integer
    Public VisitorHighRebounds As Integer
    Public HomeQ1 As Integer
    Public HomeQ2 As Integer
    Public HomeQ3 As Integer
    Public HomeQ4 As Integer
    ''' <summary>
    ''' Overtime has one field per side, so any number of overtime periods share a single total.
    ''' </summary>
    Public HomeQOT As Integer
    Public VisitorQ1 As Integer
    Public VisitorQ2 As Integer
    Public VisitorQ3 As Integer
    Public VisitorQ4 As Integer
    Public VisitorQOT As Integer
    ''' <summary>
    ''' HomeInc and VisitorInc are declared with upper bound 20, which gives 21 slots, 0 to 20. An
    ''' index outside that range raises IndexOutOfRangeException.
    ''' </summary>
    Private HomeInc(20) As Integer
    Private VisitorInc(20) As Integer
    Public LeadChanges As Integer
    Public Ties As Integer
    Public HomePointsInPaint As Integer
    Public HomeSecondChancePoints As Integer
    Public HomeFastBreakPoints As Integer
    Public HomeBiggestLead As Integer
    Public VisitorPointsInPaint As Integer
    Public VisitorSecondChancePoints As Integer
    Public VisitorFastBreakPoints As Integer
    Public VisitorBiggestLead As Integer

    Public Function GetHomeInc(ByVal iIndex As Integer) As Integer
        GetHomeInc = HomeInc(iIndex)
    End Function

    ''' <summary>
    ''' The value comes first and the index second, so SetHomeInc(7, 3) stores 7 in slot 3. The
    ''' setter overwrites the slot rather than adding to it.
    ''' </summary>
    Public Sub SetHomeInc(ByVal iHomeInc As Integer, ByVal iIndex As Integer)
        HomeInc(iIndex) = iHomeInc
    End Sub

    Public Function GetVisitorInc(ByVal iIndex As Integer) As Integer
        GetVisitorInc = VisitorInc(iIndex)
    End Function

    Public Sub SetVisitorInc(ByVal iVisitorInc As Integer, ByVal iIndex As Integer)
        VisitorInc(iIndex) = iVisitorInc
    End Sub

End Class
