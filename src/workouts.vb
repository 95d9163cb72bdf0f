''' <summary>
''' Pre-draft workouts page (day 8) of a GM who takes the stage himself. End Workouts holds the
''' workouts as the calendar holds them for everyone else (WorkoutPlayers), which moves the date on.
''' </summary>
Public Class workouts
    Inherits BasePageHandler

    Public Function loadEndWorkouts(ByVal webui As WebUI, ByVal jsonObj As Object)
        If League.GameDate = 8 Then WorkoutPlayers(True)
        Return Nothing
    End Function

End Class
