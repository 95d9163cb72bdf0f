' Keeps a rolling log of up to 20 gamecast plays, newest first, in four parallel arrays, and
' rebuilds the whole table in #gamecastgrid after each new play.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler

    '# GAMECAST
    Private GCcount As Integer
    ''' <summary>
    ''' Slot 1 holds the newest play; index 0 is unused, and each array needs room for index 20.
    ''' </summary>
    Private GCtime(), GCteam(), GCplay(), GCscore() As String

    Private Sub DisplayGC(sTime As String, sTeam As String, sPlay As String, sScore As String)
        Dim line As Integer

        GCcount += 1
        If GCcount > 20 Then
            GCcount = 20
        End If

        If GCcount >= 2 Then
            ' Copying bottom-up keeps rows from being overwritten before they move; at count 3,
            ' slot 2 goes to 3, then 1 to 2. At the cap, the old slot 20 is lost.
            For line = GCcount To 2 Step -1
                GCtime(line) = GCtime(line - 1)
                GCteam(line) = GCteam(line - 1)
                GCplay(line) = GCplay(line - 1)
                GCscore(line) = GCscore(line - 1)
            Next
        End If

        GCtime(1) = sTime
        GCteam(1) = sTeam
        GCplay(1) = sPlay
        GCscore(1) = sScore

        Dim itemhtml As String
        itemhtml = "<thead><tr><th>Time</th><th>Team</th><th>Play</th><th>Score</th></tr></thead>"
        itemhtml += "<tbody>"
        For line = 1 To GCcount
            itemhtml += "<tr><td>" & GCtime(line) & "</td><td>" & GCteam(line) & "</td><td style='width:260px'>" & GCplay(line) & "</td><td>" & GCscore(line) & "</td></tr>"
        Next
        itemhtml += "</tbody>"
        g_webUI.html("#gamecastgrid", If(itemhtml, ""), False)

    End Sub

End Class
