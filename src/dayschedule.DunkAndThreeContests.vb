' Simulates two contests on the dayschedule page, each in a single call. A first round scores
' every flagged contestant, the top scorers shoot a final, and the winner is the contestant with
' the highest final score. Both methods write round scores back onto PlayerList entries and add
' one to the champion's final score. They then insert an Awards row through g_gameDB, set the
' matching League done flag, redraw with ShowDunkInfo or ShowThreeInfo, and finally run
' vbShowGames. The two methods share no local state; each reads and writes only PlayerList, League
' and the database.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Runs the four-player dunk contest; each round for one player is ten RandomRange(3, 10) draws
    ''' (two dunks of five) added together.
    ''' </summary>
    Private Sub RunDunk(webui As ElectricUI.WebUI)

        Dim i, j, l, m As Integer
        Dim ID(4), DS1(4), DS2(4) As Integer
        Dim L1, L2, L3, L4, L5 As Integer
        Dim TID1, TID2, TD1, TE1 As Integer
        Dim params As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sqlStr As String
        For l = 1 To 4
            DS1(l) = 0
            DS2(l) = 0
        Next
        m = 1
        ' Packs the PlayerIDs of flagged players into slots 1 onward; everything below reads
        ' exactly slots 1 to 4, so it relies on four flagged players, and PlayerList.Item(ID(i))
        ' relies on a PlayerID also being that player's key in PlayerList.
        For l = 1 To PlayerList.Count
            If PlayerList.Item(l).DunkContestant = True Then
                ID(m) = PlayerList.Item(l).PlayerID
                m = m + 1
            End If
        Next
        For i = 1 To 4

            For j = 1 To 2
                For l = 1 To 5
                    L1 = RandomRange(3, 10)
                    ' For example, ten draws averaging 7 give a round score of 70.
                    DS1(i) = DS1(i) + L1
                Next
            Next
        Next
        For i = 1 To 4
            PlayerList.Item(ID(i)).DunkScore1 = DS1(i)
        Next
        TID1 = 0
        TID2 = 0
        TD1 = 0
        TE1 = 0

        ' Running maximum from 0 with a strict comparison, so on a tie the lower slot wins.
        For l = 1 To 4
            If DS1(l) > TE1 Then
                TE1 = DS1(l)
                TID1 = l

            End If
        Next

        ' Best score outside TID1's slot; for round-one scores 62, 70, 70, 55 this yields TID1 = 2
        ' and TID2 = 3.
        For l = 1 To 4
            If DS1(l) > TD1 And TID1 <> l Then
                TD1 = DS1(l)
                TID2 = l

            End If
        Next

        ' Only the two finalists get a second round; everyone else keeps a final score of 0.
        For i = 1 To 4
            If i = TID1 Or i = TID2 Then
                For j = 1 To 2
                    For l = 1 To 5
                        L1 = RandomRange(3, 10)
                        DS2(i) = DS2(i) + L1
                    Next
                Next
            Else
                DS2(i) = 0
            End If

        Next
        For i = 1 To 4
            PlayerList.Item(ID(i)).DunkScore2 = DS2(i)
        Next
        ' Bubble sort, highest final score first, carrying DS1 and ID with each swap; TE1, TD1 and
        ' TID1 are free for reuse as temporaries because finalist selection is done. The strict
        ' comparison keeps equal scores in slot order, so a tied final goes to the lower slot.
        For i = 1 To 4
            For j = 1 To 3
                If DS2(j) < DS2(j + 1) Then
                    TE1 = DS2(j)
                    TD1 = DS1(j)
                    TID1 = ID(j)
                    DS2(j) = DS2(j + 1)
                    DS1(j) = DS1(j + 1)
                    ID(j) = ID(j + 1)
                    DS2(j + 1) = TE1
                    DS1(j + 1) = TD1
                    ID(j + 1) = TID1
                End If
            Next

        Next
        ' Both non-finalists have DS2 = 0 and sit in slots 3 and 4, so they are ranked here by
        ' round-one score instead.
        If DS1(3) < DS1(4) Then
            TE1 = DS1(3)
            TID1 = ID(3)
            DS1(3) = DS1(4)
            ID(3) = ID(4)
            DS1(4) = TE1
            ID(4) = TID1
        End If
        ' Adds one to the champion's stored final score, so even when the final is tied the
        ' champion's stored score is strictly highest.
        PlayerList.Item(ID(1)).DunkScore2 = PlayerList.Item(ID(1)).DunkScore2 + 1
        params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = CObj(PlayerList.Item(ID(1)).GetUniqueID())})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = CObj(PlayerList.Item(ID(1)).GetFirstName() + " " + PlayerList.Item(ID(1)).GetLastName())})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = CObj(League.SeasonID)})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = CObj("Slam Dunk Contest Champion")})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CObj(PlayerList.Item(ID(1)).TeamID)})

        sqlStr = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
        g_gameDB.preparedInsert(sqlStr, params, Nothing)
        ' Set before ShowDunkInfo runs, so the redraw already sees the contest as finished.
        League.DunkDone = True
        ShowDunkInfo(webui)
        webui.executeJavaScript("vbShowGames()")

    End Sub
    ''' <summary>
    ''' Runs the eight-player three-point contest with three finalists. A round is 25 shots, each
    ''' compared against the player's GetFG_ATB(1) or GetFG_COR(1) rating, for at most 12 + 6 + 8 +
    ''' 4 = 30 points.
    ''' </summary>
    Private Sub RunThree(webui As ElectricUI.WebUI)

        Dim i, j, l As Integer
        Dim ID(8), DS1(8), DS2(8) As Integer
        Dim L1, L2, L3, L4, L5 As Integer
        Dim TID1, TD1, TE1, TF1, TG1, TH1 As Integer
        Dim params As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sqlStr As String
        For l = 1 To 8
            DS1(l) = 0
            DS2(l) = 0
        Next
        j = 1
        ' Same packing as RunDunk, with the same reliance on PlayerID being the PlayerList key;
        ' everything below reads slots 1 to 8, so it needs eight flagged players.
        For l = 1 To PlayerList.Count
            If PlayerList.Item(l).ThreeContestant = True Then
                ID(j) = PlayerList.Item(l).PlayerID
                j = j + 1
            End If
        Next
        For i = 1 To 8

            For l = 1 To 12

                ' A shot scores when a draw falls at or below the rating, so a higher rating
                ' scores more often. Two-point shots draw from 1 to 75 rather than 1 to 80, which
                ' makes the same rating slightly likelier to hit.
                If RandomRange(1, 80) <= PlayerList.Item(ID(i)).GetFG_ATB(1) Then
                    DS1(i) = DS1(i) + 1
                End If
            Next
            For l = 1 To 3

                If RandomRange(1, 75) <= PlayerList.Item(ID(i)).GetFG_ATB(1) Then
                    DS1(i) = DS1(i) + 2
                End If
            Next
            For l = 1 To 8

                If RandomRange(1, 80) <= PlayerList.Item(ID(i)).GetFG_COR(1) Then
                    DS1(i) = DS1(i) + 1
                End If
            Next
            For l = 1 To 2

                If RandomRange(1, 75) <= PlayerList.Item(ID(i)).GetFG_COR(1) Then
                    DS1(i) = DS1(i) + 2
                End If
            Next

        Next
        For i = 1 To 8
            PlayerList.Item(ID(i)).ThreeScore1 = DS1(i)
        Next
        TID1 = 0
        TD1 = 0
        TE1 = 0
        TF1 = 0
        TG1 = 0
        TH1 = 0
        ' Picks first, second and third by repeated running maxima that skip earlier picks; ties
        ' go to the lower slot. Because each search starts at 0 with a strict comparison, a zero
        ' score is never picked. If fewer than three players score above zero, the leftover pick
        ' variables stay 0 and that many fewer players reach the final.
        For l = 1 To 8
            If DS1(l) > TF1 Then
                TF1 = DS1(l)
                TID1 = l
            End If
        Next

        For l = 1 To 8
            If DS1(l) > TG1 And TID1 <> l Then
                TG1 = DS1(l)
                TE1 = l
            End If
        Next

        For l = 1 To 8
            If DS1(l) > TD1 And TID1 <> l And TE1 <> l Then
                TD1 = DS1(l)
                TH1 = l
            End If
        Next

        ' The up to three finalists replay the same 25-shot round; everyone else keeps a final
        ' score of 0.
        For i = 1 To 8
            If i = TID1 Or i = TE1 Or i = TH1 Then
                For l = 1 To 12

                    If RandomRange(1, 80) <= PlayerList.Item(ID(i)).GetFG_ATB(1) Then
                        DS2(i) = DS2(i) + 1
                    End If
                Next
                For l = 1 To 3

                    If RandomRange(1, 75) <= PlayerList.Item(ID(i)).GetFG_ATB(1) Then
                        DS2(i) = DS2(i) + 2
                    End If
                Next
                For l = 1 To 8

                    If RandomRange(1, 80) <= PlayerList.Item(ID(i)).GetFG_COR(1) Then
                        DS2(i) = DS2(i) + 1
                    End If
                Next
                For l = 1 To 2

                    If RandomRange(1, 75) <= PlayerList.Item(ID(i)).GetFG_COR(1) Then
                        DS2(i) = DS2(i) + 2
                    End If
                Next
            Else
                DS2(i) = 0
            End If

        Next
        For i = 1 To 8
            PlayerList.Item(ID(i)).ThreeScore2 = DS2(i)
        Next

        ' Descending bubble sort on final score carrying DS1 and ID, as in RunDunk; TF1, TG1 and
        ' TID1 are reused as swap temporaries.
        For i = 1 To 8
            For j = 1 To 7
                If DS2(j) < DS2(j + 1) Then
                    TF1 = DS2(j)
                    TG1 = DS1(j)
                    TID1 = ID(j)
                    DS2(j) = DS2(j + 1)
                    DS1(j) = DS1(j + 1)
                    ID(j) = ID(j + 1)
                    DS2(j + 1) = TF1
                    DS1(j + 1) = TG1
                    ID(j + 1) = TID1
                End If
            Next

        Next
        ' Re-sorts slots 4 to 8 by round-one score. Those slots hold exactly the non-finalists
        ' only when every finalist scored above zero in the final; otherwise a finalist with 0 can
        ' fall into them.
        For i = 4 To 8
            For j = 4 To 7
                If DS1(j) < DS1(j + 1) Then
                    TF1 = DS2(j)
                    TG1 = DS1(j)
                    TID1 = ID(j)
                    DS2(j) = DS2(j + 1)
                    DS1(j) = DS1(j + 1)
                    ID(j) = ID(j + 1)
                    DS2(j + 1) = TF1
                    DS1(j + 1) = TG1
                    ID(j + 1) = TID1
                End If
            Next

        Next


        ' Same one-point bump as in RunDunk, so the champion's stored final score is strictly
        ' highest even after a tie.
        PlayerList.Item(ID(1)).ThreeScore2 = PlayerList.Item(ID(1)).ThreeScore2 + 1
        params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = CObj(PlayerList.Item(ID(1)).GetUniqueID())})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerName", .value = CObj(PlayerList.Item(ID(1)).GetFirstName() + " " + PlayerList.Item(ID(1)).GetLastName())})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = CObj(League.SeasonID)})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@AwardName", .value = CObj("3-Point Contest Champion")})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CObj(PlayerList.Item(ID(1)).TeamID)})

        sqlStr = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
        g_gameDB.preparedInsert(sqlStr, params, Nothing)
        League.ThreePointDone = True
        ShowThreeInfo(webui)
        webui.executeJavaScript("vbShowGames()")

    End Sub

End Class
