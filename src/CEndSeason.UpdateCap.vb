' Raises the league salary cap at season end by a randomly weighted percentage, then recomputes
' the luxury cap, tiered maximum salaries, minimum salaries and rookie scale. It logs the new cap
' as a message in the commissioner database, then writes a copy into the owner database of each
' qualifying human general manager. Every figure is read from and written back to the shared
' ModGlobals.League object. The cap must therefore change before the limits that depend on it are
' recomputed.
Option Explicit On

Imports ElectricUI

Imports ElectricUI.Au.DataAccess

Partial Public Class CEndSeason

    Private Sub UpdateCap()
        Dim formerCap As Long
        Dim index As Integer
        Dim percent As Integer
        Dim SQLInsert As String
        Dim myInserts As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        Dim email As String
        Dim loopTo As Integer
        Dim i As Integer

        ' The old cap is kept before it is overwritten so the messages can quote both last
        ' season's and this season's figures.
        formerCap = ModGlobals.League.SalaryCap

        ' Weighted draw: index up to 5 gives 0%, 6-15 gives 1%, 16-35 gives 2%, 36-65 gives 3%,
        ' 66-85 gives 4%, 86-95 gives 5%, and above 95 triggers a second draw from 6 to 10.
        index = ModGlobals.RandomRange(1, 100)
        If index <= 5 Then
            percent = 0
        ElseIf index <= 15 Then
            percent = 1
        ElseIf index <= 35 Then
            percent = 2
        ElseIf index <= 65 Then
            percent = 3
        ElseIf index <= 85 Then
            percent = 4
        ElseIf index <= 95 Then
            percent = 5
        ElseIf index <= 100 Then
            percent = ModGlobals.RandomRange(6, 10)
        End If

        ' Int floors the product before conversion, and the cap compounds year on year. For
        ' example, 100,000,000 at 3% becomes 103,000,000.
        ModGlobals.League.SalaryCap = CInt(Int(ModGlobals.League.SalaryCap * ((100 + percent) / 100.0#)))
        ' The luxury cap sits 22% above the new cap, not the old one. For example, 103,000,000
        ' gives 125,660,000.
        ModGlobals.League.LuxuryCap = CInt(Int(ModGlobals.League.SalaryCap * 1.22))

        ' Maximum salary tiers are shares of the new cap: slots 1-6 get 25%, 7-9 get 30% and slot
        ' 10 gets 35%. A cap of 103,000,000 gives 25,750,000, 30,900,000 and 36,050,000.
        For index = 1 To 6
            ModGlobals.League.SetLeagueMax(CInt(Int(ModGlobals.League.SalaryCap * 0.25)), index)
        Next index
        For index = 7 To 9
            ModGlobals.League.SetLeagueMax(CInt(Int(ModGlobals.League.SalaryCap * 0.3)), index)
        Next index
        For index = 10 To 10
            ModGlobals.League.SetLeagueMax(CInt(Int(ModGlobals.League.SalaryCap * 0.35)), index)
        Next index

        ' Minimums grow by a fixed 3% of their own previous values, regardless of the cap
        ' percentage drawn. For example, 500,000 becomes 515,000.
        For index = 1 To 10
            ModGlobals.League.SetLeagueMin(CInt(Int(ModGlobals.League.GetLeagueMin(index) * 1.03)), index)
        Next index

        ' All 32 rookie scale slots rise 3.5% on their previous values, truncated the same way.
        For index = 1 To 32
            ModGlobals.League.SetRookie(CInt(Int(ModGlobals.League.GetRookie(index) * 1.035)), index)
        Next index

        'SEND OUT THE MAIL

        email = "The salary cap for this season has been set at $" & Format(ModGlobals.League.SalaryCap, "0,000") & " - last year's cap was at $" & Format(formerCap, "0,000") & ". This means the luxury cap has now become $" & Format(ModGlobals.League.LuxuryCap, "0,000") & "."

        ' The commissioner-side copy carries UserID 0 and TeamID 0 and uses a fixed sender, unlike
        ' the per-manager copies below.
        myInserts = New List(Of insertParameterSQLite)

        myInserts.Add(New insertParameterSQLite With {
                      .name = "@From",
                      .value = "DDS:PB 2022 Developer"
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@Subject",
                      .value = "Salary Cap Changes"
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@Message",
                      .value = email
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@Day",
                      .value = ModGlobals.League.GameDate
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@UserID",
                      .value = 0
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@ActionNeeded",
                      .value = 0
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@ActionTaken",
                      .value = 0
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@Read",
                      .value = 0
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@Player",
                      .value = 0
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@TeamID",
                      .value = 0
        })
        myInserts.Add(New insertParameterSQLite With {
                      .name = "@Type",
                      .value = "capupdate"
        })
        SQLInsert = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        g_commishDB.preparedInsert(SQLInsert, myInserts, Nothing)

        ' NonPlayerList is walked with 1-based indexes up to its Count.
        loopTo = ModGlobals.NonPlayerList.Count()
        For i = 1 To loopTo
            ' Only human general managers whose TeamID falls between 1 and 32 receive a copy. The
            ' inner conditions use And, so all three are evaluated even when an earlier one is
            ' false.
            If ModGlobals.NonPlayerList.Item(i).IsHuman AndAlso (ModGlobals.NonPlayerList.Item(i).IsGM And ModGlobals.NonPlayerList.Item(i).TeamID > 0 And ModGlobals.NonPlayerList.Item(i).TeamID <= 32) Then


                email = "The salary cap for this season has been set at $" & Format(ModGlobals.League.SalaryCap, "0,000") & " - last year's cap was at $" & Format(formerCap, "0,000") & ". This means the luxury cap has now become $" & Format(ModGlobals.League.LuxuryCap, "0,000") & "."

                ' A new parameter list is built for each recipient so entries from the previous
                ' iteration are not carried over or duplicated.
                myInserts = New List(Of insertParameterSQLite)

                myInserts.Add(New insertParameterSQLite With {
                .name = "@From",
                .value = "League Commissioner"
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@Subject",
                              .value = "Salary Cap Changes"
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@Message",
                              .value = email
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@Day",
                              .value = ModGlobals.League.GameDate
                })
                ' Here UserID is the recipient's NonPlayerID, tying the message to that manager.
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@UserID",
                              .value = ModGlobals.NonPlayerList.Item(i).NonPlayerID
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@ActionNeeded",
                              .value = 0
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@ActionTaken",
                              .value = 0
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@Read",
                              .value = 0
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@Player",
                              .value = 0
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@TeamID",
                              .value = 0
                })
                myInserts.Add(New insertParameterSQLite With {
                              .name = "@Type",
                              .value = "capupdate"
                })
                SQLInsert = "INSERT INTO Emails ([From], Subject, Message, Day, UserID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @UserID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' Each copy is inserted into the owner database selected by the recipient's
                ' NonPlayerID, not into the commissioner database.
                g_ownerDB(CShort(ModGlobals.NonPlayerList.Item(i).NonPlayerID)).preparedInsert(SQLInsert, myInserts, Nothing)

            End If

        Next i

    End Sub

End Class
