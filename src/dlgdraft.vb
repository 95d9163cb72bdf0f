''' <summary>
''' Development-league draft page (day 108) of a user who manages his affiliate's lineup. End Draft
''' holds the draft as the calendar holds it for everyone else (CDlgDraft), which moves the date on.
''' </summary>
Public Class dlgdraft
    Inherits BasePageHandler

    Public Function loadEndDraft(ByVal webui As WebUI, ByVal jsonObj As Object)
        If League.GameDate = 108 Then Call New CDlgDraft().Initialize()
        webui.GoToPage("dashboard.html", True)
        Return Nothing
    End Function

End Class
