' Installs the non-player picked by intUser as a team's coach or GM, and also offers a cancel
' handler that drops the loaded league and goes back to the main menu. FinalizeJob reads and
' writes the shared NonPlayerList and TeamList, so it must run before loadCancel sets them to
' Nothing.
Partial Public Class create4
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Private Sub FinalizeJob()
        Dim lngJobPay As Long
        Dim objNp As clsNonPlayer

        objNp = NonPlayerList.Item(intUser)

        If objNp.IsCoach = True Then
            lngJobPay = 0
            ' Pay sums rating-weighted amounts; for example, all five ratings at 50 give 37,500 +
            ' 4 × 200,000 = 837,500.
            lngJobPay = lngJobPay + (objNp.GetStrategy(1) / 100) * 75000
            lngJobPay = lngJobPay + (objNp.GetEvalOff(1) / 100) * 400000
            lngJobPay = lngJobPay + (objNp.GetEvalDef(1) / 100) * 400000
            lngJobPay = lngJobPay + (objNp.GetEvalPot(1) / 100) * 400000
            lngJobPay = lngJobPay + (objNp.GetDevPlayer(1) / 100) * 400000

            ' IDs below 33 keep full pay with a 500,000 floor. IDs 33–64 take 5%, clamped to
            ' 25,000–100,000, so 837,500 becomes 41,875. Higher IDs take 15%, clamped to
            ' 50,000–1,000,000.
            If objNp.TeamID < 33 Then
                lngJobPay = lngJobPay * 1

                If lngJobPay <= 500000 Then lngJobPay = 500000
            ElseIf objNp.TeamID <= 64 Then
                lngJobPay = Int(lngJobPay * 0.05)

                If lngJobPay >= 100000 Then
                    lngJobPay = 100000
                ElseIf lngJobPay <= 25000 Then
                    lngJobPay = 25000
                End If
            Else
                lngJobPay = Int(lngJobPay * 0.15)

                If lngJobPay >= 1000000 Then
                    lngJobPay = 1000000
                ElseIf lngJobPay <= 50000 Then
                    lngJobPay = 50000
                End If
            End If

            ' The sitting coach is released, with its contract zeroed, before slot 1 is
            ' overwritten.
            If TeamList.Item(objNp.TeamID).GetCoachID(1) > 0 Then
                NonPlayerList.Item(TeamList.Item(objNp.TeamID).GetCoachID(1)).TeamID = 0 'Fire the team's current coach

                NonPlayerList.Item(TeamList.Item(objNp.TeamID).GetCoachID(1)).ContractYears = 0

                For i As Integer = 1 To 7
                    NonPlayerList.Item(TeamList.Item(objNp.TeamID).GetCoachID(1)).SetContractYear(0, i)
                Next
            End If

            TeamList.Item(objNp.TeamID).SetCoachID(objNp.NonPlayerID, 1)

            ' Clearing all seven years first means only the years drawn below hold the new pay.
            For i As Integer = 1 To 7
                objNp.SetContractYear(0, i)
            Next

            objNp.ContractYears = RandomRange(3, 4)

            For i As Integer = 1 To objNp.ContractYears
                objNp.SetContractYear(CInt(lngJobPay), i)
            Next

            TeamList.Item(objNp.TeamID).HumanOwned = True
        ElseIf objNp.IsGM Then
            ' A GM who is also the team's coach keeps their team.
            If TeamList.Item(objNp.TeamID).GMID > 0 AndAlso TeamList.Item(objNp.TeamID).GMID <> TeamList.Item(objNp.TeamID).GetCoachID(1) Then
                NonPlayerList.Item(TeamList.Item(objNp.TeamID).GMID).TeamID = 0 'Fire the team's current GM
            End If

            TeamList.Item(objNp.TeamID).GMID = objNp.NonPlayerID

            ' A GM gets no contract: zero years and zero pay.
            objNp.ContractYears = 0

            For i As Integer = 1 To 7
                objNp.SetContractYear(0, i)
            Next

            TeamList.Item(objNp.TeamID).HumanOwned = True
        End If

        objNp = Nothing
    End Sub

    Public Function loadCancel(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        ' Dropping the shared lists discards the partly built league.
        TeamList = Nothing
        SummerTeamList = Nothing
        NonPlayerList = Nothing
        League = Nothing
        TeamStatsList = Nothing
        InjuryList = Nothing

        webui.GoToPage("mainmenu.html", True)

        Return Nothing
    End Function
End Class
