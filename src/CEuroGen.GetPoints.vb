' Draws a random points value from a range chosen by a prestige band and a level; within each
' band, lower level numbers get higher ranges.
Partial Public Class CEuroGen
    Private Function GetPoints(ByVal intPrestige As Integer, ByVal intLevel As Integer) As Integer
        ' A level of 0 is handled as level 1. Negative levels and levels above 3 fall to each
        ' band's last Else and get that band's lowest range.
        If intLevel = 0 Then intLevel = 1
        ' Prestige is tested top-down against 70, 60, 45, 30 and 15, so the first threshold it
        ' meets decides the band. For example, prestige 50 with level 2 fails the first two tests
        ' and returns RandomRange(225, 265).
        If intPrestige >= 70 Then
            If intLevel = 1 Then
                Return RandomRange(400, 475)
            ElseIf intLevel = 2 Then
                Return RandomRange(275, 335)
            ElseIf intLevel = 3 Then
                Return RandomRange(225, 285)
            Else
                Return RandomRange(175, 225)
            End If
        ElseIf intPrestige >= 60 Then
            If intLevel = 1 Then
                Return RandomRange(350, 400)
            ElseIf intLevel = 2 Then
                Return RandomRange(250, 300)
            ElseIf intLevel = 3 Then
                Return RandomRange(200, 250)
            Else
                Return RandomRange(150, 200)
            End If
        ElseIf intPrestige >= 45 Then
            If intLevel = 1 Then
                Return RandomRange(300, 350)
            ElseIf intLevel = 2 Then
                Return RandomRange(225, 265)
            ElseIf intLevel = 3 Then
                Return RandomRange(175, 215)
            Else
                Return RandomRange(150, 190)
            End If
        ElseIf intPrestige >= 30 Then
            If intLevel = 1 Then
                Return RandomRange(250, 300)
            ElseIf intLevel = 2 Then
                Return RandomRange(200, 240)
            ElseIf intLevel = 3 Then
                Return RandomRange(150, 190)
            Else
                Return RandomRange(130, 170)
            End If
        ElseIf intPrestige >= 15 Then
            If intLevel = 1 Then
                Return RandomRange(200, 250)
            ElseIf intLevel = 2 Then
                Return RandomRange(165, 190)
            ElseIf intLevel = 3 Then
                Return RandomRange(130, 155)
            Else
                Return RandomRange(125, 150)
            End If
        Else
            If intLevel = 1 Then
                Return RandomRange(200, 250)
            ElseIf intLevel = 2 Then
                Return RandomRange(125, 150)
            ElseIf intLevel = 3 Then
                Return RandomRange(115, 140)
            Else
                Return RandomRange(100, 125)
            End If
        End If
    End Function
End Class
