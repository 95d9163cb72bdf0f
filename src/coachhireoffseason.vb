''' <summary>
''' Coach hiring page (days 2 to 7) of a GM who takes the stage himself. End Day runs the day as the
''' calendar runs it for everyone else: the computer teams' offers and the coaches' decisions
''' (AICoachOffers), which move the date on.
''' </summary>
Public Class coachhireoffseason
    Inherits BasePageHandler

    Public Function loadEndDay(ByVal webui As WebUI, ByVal jsonObj As Object)
        If League.GameDate >= 2 And League.GameDate <= 7 Then AICoachOffers()
        webui.GoToPage("dashboard.html", True)
        Return Nothing
    End Function

End Class
