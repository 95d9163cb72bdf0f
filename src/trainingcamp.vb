''' <summary>
''' Training camp page (day 106). Run Camp holds the camp of every team (RunTC from the page), which
''' writes the user's players' results into #tcresultstext and moves the date on.
''' </summary>
Public Class trainingcamp
    Inherits BasePageHandler

    Public Function loadRunCamp(ByVal webui As WebUI, ByVal jsonObj As Object)
        If League.GameDate = 106 Then RunTC(True)
        Return Nothing
    End Function

End Class
