' For each player on team 500, derives combine results (vertical, dash time and made shots out of
' 25 in three drills) from that player's ratings plus random draws, and writes them with one
' UPDATE to the Rookies row whose RookieID equals the PlayerID.
Imports ElectricUI.Au.DataAccess
Partial Module modProcesses
    Public Sub GenerateRookieCombine()
        Dim i As Integer
        Dim RookieCount, RNum, HoopSkill, TempOut, j, SUBJECT As Integer
        Dim sqlParams As New System.Collections.Generic.List(Of insertParameterSQLite)
        Dim whereClause As String
        RookieCount = 0
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).TeamID = 500 Then RookieCount = RookieCount + 1
        Next
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i).TeamID = 500 Then
                ' A fresh list per rookie keeps parameters from piling up across rows.
                sqlParams = New System.Collections.Generic.List(Of insertParameterSQLite)

                ' Example: DunkRate 50 and block 30 give 19 + 0.5 + 0.3 = 19.8.
                sqlParams.Add(New insertParameterSQLite With {.name = "@Vertical", .value = 19.0 + PlayerList.Item(i).DunkRate / 100.0 + PlayerList.Item(i).GetBlock(1) / 100.0})
                ' RNum is an Integer, so the sum is rounded. Example: draw 5, weight 210 (20),
                ' defender 60 and steal 40 (33.33), position 3 gives 61, so Dash is 3.41. Heavier
                ' and weaker-defending players get higher times.
                RNum = RandomRange(1, 10) + (PlayerList.Item(i).Weight - 150) / 3.0 + (200 - PlayerList.Item(i).GetDefender(1) - PlayerList.Item(i).GetSteal(1)) / 3.0 + PlayerList.Item(i).Position
                sqlParams.Add(New insertParameterSQLite With {.name = "@Dash", .value = 2.8 + RNum / 100.0})

                'THREES MADE 0-25
                j = 0
                ' Int truncates the sum before halving, and the Integer assignment rounds.
                ' Example: 35 + 38 = 73, 36.5, stored as 36.
                HoopSkill = Int(PlayerList.Item(i).GetFG_COR(1) + PlayerList.Item(i).GetFG_ATB(1)) / 2.0
                For SUBJECT = 1 To 25
                    TempOut = RandomRange(1, 100)
                    ' A drill's count is how many of its 25 draws land at or below HoopSkill.
                    If TempOut <= HoopSkill Then j += 1
                Next SUBJECT
                sqlParams.Add(New insertParameterSQLite With {.name = "@ThreeMade", .value = j})
                'DRIBBLE ALLEY MADE 0-25
                j = 0
                HoopSkill = PlayerList.Item(i).GetFG_MID(1) * 0.975
                For SUBJECT = 1 To 25
                    TempOut = RandomRange(1, 100)
                    If TempOut <= HoopSkill Then j += 1
                Next SUBJECT
                sqlParams.Add(New insertParameterSQLite With {.name = "@DribbleMade", .value = j})
                'DRIVING ALLEY MADE 0-25
                j = 0
                HoopSkill = PlayerList.Item(i).GetFG_MID(1) * 1.025
                For SUBJECT = 1 To 25
                    TempOut = RandomRange(1, 100)
                    If TempOut <= HoopSkill Then j += 1
                Next SUBJECT
                sqlParams.Add(New insertParameterSQLite With {.name = "@CutMade", .value = j})
                sqlParams.Add(New insertParameterSQLite With {.name = "@RookieID", .value = PlayerList.Item(i).PlayerID})
                whereClause = "UPDATE Rookies SET Vertical = @Vertical, Dash = @Dash, ThreeMade = @ThreeMade, DribbleMade = @DribbleMade, CutMade = @CutMade WHERE RookieID = @RookieID"

                g_gameDB.preparedInsert(whereClause, sqlParams, Nothing)
            End If
        Next
    End Sub
End Module
