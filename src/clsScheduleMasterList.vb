''' <summary>
''' The global ScheduleList: one clsScheduleList of games for each game day, indexed by the day
''' (1 to 365). A day read in range that holds no list gets a new empty one, so games can always
''' be added to it; a day outside 0 to 365 reads as Nothing. Setting a day to Nothing drops its
''' games.
''' </summary>
Public Class clsScheduleMasterList

    Private mvarDays(365) As clsScheduleList

    Default Public Property Item(ByVal iDay As Integer) As clsScheduleList
        Get
            If iDay < 0 Or iDay > UBound(mvarDays) Then Return Nothing
            If mvarDays(iDay) Is Nothing Then mvarDays(iDay) = New clsScheduleList
            Item = mvarDays(iDay)
        End Get
        Set(ByVal value As clsScheduleList)
            mvarDays(iDay) = value
        End Set
    End Property

End Class
