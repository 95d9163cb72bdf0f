''' <summary>
''' Free agency page (days 27 to 46) of a GM who takes the stage himself. End Day runs the day as the
''' calendar runs it for everyone else: the computer teams' offers and the players' signings
''' (AIFAOffers), which move the date on.
''' </summary>
Public Class freeagentsoffseason
    Inherits BasePageHandler

    Public Function loadEndDay(ByVal webui As WebUI, ByVal jsonObj As Object)
        If League.GameDate >= 27 And League.GameDate <= 46 Then AIFAOffers(False)
        webui.GoToPage("dashboard.html", True)
        Return Nothing
    End Function

End Class
