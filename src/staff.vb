Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports ElectricUI
Imports ElectricUI.Au
Imports System.Text


Public Class staff
    'traditional page elements
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground 'declares our page can have a special background

    Private sColor As String

    Private lBudgetStatus As Long
    Private intCoach As Integer
    Private iFound As Integer
    Private lContract As Integer
    Private lLastOffer As Integer
    Private lBuyout As Integer
    Private intYears As Integer
    Private intPosition As Integer
    Private intSituation As Integer
    Private bExtended As Boolean

    Private sCoach As String
    Private sMood As String
    Private sDemand As String
    Private sReply As String

    Private sPhotoChosen As String

    Private sTransaction As String

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        '

        'set the active page flag
        sActiveForm = "Staff"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
        '
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim str As String
        Dim sLogo As String = ""
        Dim sDate As String

        Dim sRecord As String
        Dim sSalary As String
        Dim sCap As String
        Dim sTemp As String
        Dim sStreak As String
        Dim dPPG As Double
        Dim dOPPG As Double
        Dim dAPG As Double
        Dim dRPG As Double

        str = League.GetLeagueName(League.LeagueLoaded)

        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) = True Then
            sLogo = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & str
            webui.setCenterWindowRegion(sLogo) 'setting the center region
        Else
            webui.setCenterWindowRegion(str) 'setting the center region
        End If

        sDate = GetToday()

        webui.setRightWindowRegion(sDate)

        If League.TeamLoaded <= 0 Then
            League.TeamLoaded = 1
        End If

        With TeamList.Item(League.TeamLoaded)
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            'get record, salary, cap
            sRecord = .Wins & "-" & .Losses
            If .TeamID <= 32 Then 'IT IS THE NBA AND SO THERE ARE HARD SALARY CAPS
                sSalary = "$" & Format(.TeamSalary, "0,000")
                sCap = "$" & Format(.CapStatus, "0,000")
            Else
                sSalary = "$" & Format(.TeamSalary, "0,000")
                sCap = "N/A"
            End If
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                'get PPG
                dPPG = CDbl(TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG)
                'get OPPG
                dOPPG = CDbl(TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG)
                'get APG
                dAPG = CDbl(TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG)
                'get RPG
                dRPG = CDbl((TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG)
                'get streak
                sStreak = GetStreak(.TeamID)
            Else
                dPPG = 0
                dOPPG = 0
                dAPG = 0
                dRPG = 0
                sStreak = "-"
            End If
        End With

        sTemp = "<div class='column' style='height:114px; width:100%; background-color:" & sColor & "; background-image: linear-gradient(to right, " & sColor & " , rgba(0,0,0,0.5));'>"
        sTemp = sTemp & "<div style='overflow:hidden; position:relative; left:720px; top:-15px; width:300px; height:114px'>"
        sTemp = sTemp & "<img style='position:absolute; opacity:0.3; left:0px; top:-110px; width:300px' src=disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath & ">"
        sTemp = sTemp & "</div>"
        sTemp = sTemp & "<div class='ui two column grid' style='margin-top:-118px'>"
        sTemp = sTemp & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-13px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath & "'></div>"
        sTemp = sTemp & "<div class='column' style='width:1600px; margin-top:-22px'>"
        sTemp = sTemp & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(TeamList.Item(League.TeamLoaded).GetCityName) & "</b> " & UCase(TeamList.Item(League.TeamLoaded).GetTeamName) & "</font>"
        sTemp = sTemp & "<div class='ui divider' style='margin-top:-15px'></div>"
        sTemp = sTemp & "<div class='ui eight column grid' style='margin-top:-22px'>"
        sTemp = sTemp & "<div class='column' style='width:12%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sRecord & "</div><div class='label' style='color:white'>Record</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:12%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:9%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dPPG, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:9%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dOPPG, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:9%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dAPG, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:9%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dRPG, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:20%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sSalary & "</div><div class='label' style='color:white'>Team Salary</div></div></div>"
        sTemp = sTemp & "<div class='column' style='width:20%'>"
        sTemp = sTemp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sCap & "</div><div class='label' style='color:white'>Cap Status</div></div></div>"
        sTemp = sTemp & "</div></div></div></div></div>"
        webui.html("#teambanner", sTemp & "", False)

        'this is where we must calculate budget
        sTemp = CalculateBudget()
        webui.html("#budget", "<h3 style='color:white'><i class='file invoice dollar icon' style='color:white'></i> <b>Remaining Budget:</b> $" & sTemp & "</h3>", False)

        webui.html("#ddselectbudget", getBudgets(), False)

        bExtended = False
    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
        '
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
        '
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        'return a URI corresponding to the background image to display
        Return "app://backgrounds/bg.png"
    End Function

    '######################################################
    '### START UI/SERVER FUNCTIONS - DO NOT EDIT BELOW ####
    '######################################################

    Public Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'this function just gets passed back to page
        Dim strReturn As New Dictionary(Of String, Object)
        Dim str As String
        Dim sSeasons As String
        Dim sRole As String
        Dim sTemp As String
        Dim intRating As Integer
        Dim intYears As Integer

        'control buttons with this info
        If UserLoaded <> TeamList.Item(League.TeamLoaded).GMID And UserLoaded > 0 Then
            strReturn.Add("ishuman", "N")
        Else
            strReturn.Add("ishuman", "Y")
        End If

        'see if we allow team budget
        If League.TeamLoaded <= 32 Then strReturn.Add("usebudget", "Y") Else strReturn.Add("usebudget", "N")
        strReturn.Add("budgetlevel", TeamList.Item(League.TeamLoaded).TrainingStaff)

        'now lets load staff
        If TeamList.Item(League.TeamLoaded).GMID > 0 Then
            strReturn.Add("hasGM", "Y")

            With NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID)
                'photo
                str = "disk://graphics/nonplayers/" & .GetNonPlayerPhoto
                webui.html("#imgstaffpic1", "<img src='" & str & "' style='max-width:185px; max-height:135px'>", False)

                If .GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        str = NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID).CoachStyle & ".png"
                        webui.html("#imgclothespic1", "<img src='disk://graphics/nonplayers/clothes/" & str & "' style='max-width:185px; max-height:135px'>", False)
                    Else
                        webui.html("#imgclothespic1", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic1", "<img src=''>", False)
                End If

                webui.html("#gmname", "<a nonplayerID=" & .NonPlayerID & " class='nonplayer-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                webui.html("#gminfo", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & .Age & " years old<br /><i class='briefcase icon'></i> " & .GMExperience & " years experience<br /><i class='thumbs up icon'></i> " & .GMWinSeasons & " winning seasons<br /><i class='sitemap icon'></i> " & .GMPlayoffs & " playoffs made<br /><i class='trophy icon'></i> " & .GMTitles & " championships<br /></h5>", False)

                'ratings
                intRating = GetStarRating(.GetEvalOff(1))
                strReturn.Add("rating1", intRating)
                intRating = GetStarRating(.GetEvalDef(1))
                strReturn.Add("rating2", intRating)
                intRating = GetStarRating(.GetEvalPot(1))
                strReturn.Add("rating3", intRating)
                intRating = GetStarRating(.GetStrategy(1))
                strReturn.Add("rating4", intRating)
                intRating = GetStarRating(.GetDevPlayer(1))
                strReturn.Add("rating5", intRating)

                'see if we allow them to become coach
                If League.LocalMode = True And .NonPlayerID = UserLoaded And TeamList.Item(League.TeamLoaded).GetCoachID(1) = 0 Then
                    strReturn.Add("becomecoach", "Y")
                Else
                    strReturn.Add("becomecoach", "N")
                End If
            End With
        Else 'GM doesn't exist
            strReturn.Add("hasGM", "N")

            webui.html("#imgstaffpic1", "<img src=''>", False)
            webui.html("#imgclothespic1", "<img src=''>", False)

            webui.html("#gminfo", "", False)

            strReturn.Add("rating1", 0)
            strReturn.Add("rating2", 0)
            strReturn.Add("rating3", 0)
            strReturn.Add("rating4", 0)
            strReturn.Add("rating5", 0)
            strReturn.Add("becomecoach", "N")
        End If

        'coaches
        'Coach 1
        If TeamList.Item(League.TeamLoaded).GetCoachID(1) > 0 Then
            strReturn.Add("hasC1", "Y")

            With NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(1))
                'photo
                str = "disk://graphics/nonplayers/" & .GetNonPlayerPhoto
                webui.html("#imgstaffpic2", "<img src='" & str & "' style='max-width:185px; max-height:135px'>", False)

                If .GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        str = NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(1)).CoachStyle & ".png"
                        webui.html("#imgclothespic2", "<img src='disk://graphics/nonplayers/clothes/" & str & "' style='max-width:185px; max-height:135px'>", False)
                    Else
                        webui.html("#imgclothespic2", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic2", "<img src=''>", False)
                End If

                If .TeamID <= 32 Then
                    sSeasons = .GetExperience(1)
                    sTemp = .GetWins(1) & "-" & .GetLosses(1)
                    intYears = .GetPlayoffs(1)
                    sRole = .GetTitles(1)
                ElseIf .TeamID <= 64 Then
                    sSeasons = .GetExperience(2)
                    sTemp = .GetWins(2) & "-" & .GetLosses(2)
                    intYears = .GetPlayoffs(2)
                    sRole = .GetTitles(2)
                Else
                    sSeasons = .GetExperience(3)
                    sTemp = .GetWins(3) & "-" & .GetLosses(3)
                    intYears = .GetPlayoffs(3)
                    sRole = .GetTitles(3)
                End If

                webui.html("#coach1name", "<a nonplayerID=" & .NonPlayerID & " class='nonplayer-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                webui.html("#coach1info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & .Age & " years old<br /><i class='briefcase cake icon'></i> " & sSeasons & " years experience<br /><i class='money check alternate icon'></i> $" & Format(.GetContractYear(1), "0,000") & " per year<br /><i class='clock icon'></i> " & .ContractYears & " years remaining<br /><i class='thumbs up icon'></i> " & sTemp & " W/L record<br /><i class='sitemap icon'></i> " & intYears & " playoffs made<br /><i class='trophy icon'></i> " & sRole & " championships<br /></h5>", False)

                'ratings
                intRating = GetStarRating(.GetEvalOff(1))
                strReturn.Add("rating6", intRating)
                intRating = GetStarRating(.GetEvalDef(1))
                strReturn.Add("rating7", intRating)
                intRating = GetStarRating(.GetEvalPot(1))
                strReturn.Add("rating8", intRating)
                intRating = GetStarRating(.GetStrategy(1))
                strReturn.Add("rating9", intRating)
                intRating = GetStarRating(.GetDevPlayer(1))
                strReturn.Add("rating10", intRating)
            End With
        Else
            strReturn.Add("hasC1", "N")

            webui.html("#imgstaffpic2", "<img src='disk://graphics/nonplayers/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic2", "<img src=''>", False)

            webui.html("#coach1info", "", False)

            strReturn.Add("rating6", 0)
            strReturn.Add("rating7", 0)
            strReturn.Add("rating8", 0)
            strReturn.Add("rating9", 0)
            strReturn.Add("rating10", 0)
        End If

        'Coach 2
        If TeamList.Item(League.TeamLoaded).GetCoachID(2) > 0 Then
            strReturn.Add("hasC2", "Y")

            With NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(2))
                'photo
                str = "disk://graphics/nonplayers/" & .GetNonPlayerPhoto
                webui.html("#imgstaffpic3", "<img src='" & str & "' style='max-width:185px; max-height:135px'>", False)

                If .GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        str = NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(2)).CoachStyle & ".png"
                        webui.html("#imgclothespic3", "<img src='disk://graphics/nonplayers/clothes/" & str & "' style='max-width:185px; max-height:135px'>", False)
                    Else
                        webui.html("#imgclothespic3", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic3", "<img src=''>", False)
                End If

                webui.html("#coach2name", "<a nonplayerID=" & .NonPlayerID & " class='nonplayer-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                webui.html("#coach2info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & .Age & " years old<br /><i class='money check alternate icon'></i> $" & Format(.GetContractYear(1), "0,000") & " per year<br /><i class='clock icon'></i> " & .ContractYears & " years remaining<br /></h5>", False)

                'ratings
                intRating = GetStarRating(.GetEvalOff(1))
                strReturn.Add("rating11", intRating)
                intRating = GetStarRating(.GetEvalDef(1))
                strReturn.Add("rating12", intRating)
                intRating = GetStarRating(.GetEvalPot(1))
                strReturn.Add("rating13", intRating)
                intRating = GetStarRating(.GetStrategy(1))
                strReturn.Add("rating14", intRating)
                intRating = GetStarRating(.GetDevPlayer(1))
                strReturn.Add("rating15", intRating)
            End With
        Else
            webui.html("#imgstaffpic3", "<img src='disk://graphics/nonplayers/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic3", "<img src=''>", False)

            webui.html("#coach2info", "", False)

            strReturn.Add("rating11", 0)
            strReturn.Add("rating12", 0)
            strReturn.Add("rating13", 0)
            strReturn.Add("rating14", 0)
            strReturn.Add("rating15", 0)
        End If

        'Coach 3
        If TeamList.Item(League.TeamLoaded).GetCoachID(3) > 0 Then
            strReturn.Add("hasC3", "Y")

            With NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(3))
                'photo
                str = "disk://graphics/nonplayers/" & .GetNonPlayerPhoto
                webui.html("#imgstaffpic4", "<img src='" & str & "' style='max-width:185px; max-height:135px'>", False)

                If .GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        str = NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(3)).CoachStyle & ".png"
                        webui.html("#imgclothespic4", "<img src='disk://graphics/nonplayers/clothes/" & str & "' style='max-width:185px; max-height:135px'>", False)
                    Else
                        webui.html("#imgclothespic4", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic4", "<img src=''>", False)
                End If

                webui.html("#coach3name", "<a nonplayerID=" & .NonPlayerID & " class='nonplayer-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                webui.html("#coach3info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & .Age & " years old<br /><i class='money check alternate icon'></i> $" & Format(.GetContractYear(1), "0,000") & " per year<br /><i class='clock icon'></i> " & .ContractYears & " years remaining<br /></h5>", False)

                'ratings
                intRating = GetStarRating(.GetEvalOff(1))
                strReturn.Add("rating16", intRating)
                intRating = GetStarRating(.GetEvalDef(1))
                strReturn.Add("rating17", intRating)
                intRating = GetStarRating(.GetEvalPot(1))
                strReturn.Add("rating18", intRating)
                intRating = GetStarRating(.GetStrategy(1))
                strReturn.Add("rating19", intRating)
                intRating = GetStarRating(.GetDevPlayer(1))
                strReturn.Add("rating20", intRating)
            End With
        Else
            strReturn.Add("hasC3", "N")
            webui.html("#imgstaffpic4", "<img src='disk://graphics/nonplayers/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic4", "<img src=''>", False)

            webui.html("#coach3info", "", False)

            strReturn.Add("rating16", 0)
            strReturn.Add("rating17", 0)
            strReturn.Add("rating18", 0)
            strReturn.Add("rating19", 0)
            strReturn.Add("rating20", 0)
        End If

        'Coach 4
        If TeamList.Item(League.TeamLoaded).GetCoachID(4) > 0 Then
            strReturn.Add("hasC4", "Y")

            With NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(4))
                'photo
                str = "disk://graphics/nonplayers/" & .GetNonPlayerPhoto
                webui.html("#imgstaffpic5", "<img src='" & str & "' style='max-width:185px; max-height:135px'>", False)

                If .GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                    If .CoachStyle > 0 Then
                        str = NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(4)).CoachStyle & ".png"
                        webui.html("#imgclothespic5", "<img src='disk://graphics/nonplayers/clothes/" & str & "' style='max-width:185px; max-height:135px'>", False)
                    Else
                        webui.html("#imgclothespic5", "<img src='disk://graphics/nonplayers/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                    End If
                Else
                    webui.html("#imgclothespic5", "<img src=''>", False)
                End If

                webui.html("#coach4name", "<a nonplayerID=" & .NonPlayerID & " class='nonplayer-link'>" & .GetFirstName & " " & .GetLastName & "</a>", False)
                webui.html("#coach4info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & .Age & " years old<br /><i class='money check alternate icon'></i> $" & Format(.GetContractYear(1), "0,000") & " per year<br /><i class='clock icon'></i> " & .ContractYears & " years remaining<br /></h5>", False)

                'ratings
                intRating = GetStarRating(.GetEvalOff(1))
                strReturn.Add("rating21", intRating)
                intRating = GetStarRating(.GetEvalDef(1))
                strReturn.Add("rating22", intRating)
                intRating = GetStarRating(.GetEvalPot(1))
                strReturn.Add("rating23", intRating)
                intRating = GetStarRating(.GetStrategy(1))
                strReturn.Add("rating24", intRating)
                intRating = GetStarRating(.GetDevPlayer(1))
                strReturn.Add("rating25", intRating)
            End With
        Else
            strReturn.Add("hasC4", "N")
            webui.html("#imgstaffpic5", "<img src='disk://graphics/nonplayers/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic5", "<img src=''>", False)

            webui.html("#coach4info", "", False)

            strReturn.Add("rating21", 0)
            strReturn.Add("rating22", 0)
            strReturn.Add("rating23", 0)
            strReturn.Add("rating24", 0)
            strReturn.Add("rating25", 0)
        End If

        strReturn.Add("color", sColor)

        Return strReturn
    End Function

    Private Function CalculateBudget() As String
        Dim sTemp As String
        Dim lCoaches As Long
        Dim lTraining As Long
        Dim lStaff As Long
        Dim i As Integer

        If League.TeamLoaded <= 32 Then
            lCoaches = 0

            For i = 1 To 4
                If TeamList.Item(League.TeamLoaded).GetCoachID(i) > 0 Then
                    lCoaches += NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(i)).GetContractYear(1)
                End If
            Next

            lTraining = GetTrainingCosts(League.TeamLoaded)
            lStaff = CalculateStaffBudget(League.TeamLoaded)

            lBudgetStatus = (lStaff - lCoaches - lTraining)

            sTemp = Format(lBudgetStatus, "0,000")
        Else
            sTemp = "N/A"
        End If

        Return sTemp
    End Function

    Private Function GetStarRating(iRating As Integer) As Integer
        If iRating <= 30 Then
            Return 1
        ElseIf iRating < 55 Then
            Return 2
        ElseIf iRating < 75 Then
            Return 3
        ElseIf iRating < 90 Then
            Return 4
        Else
            Return 5
        End If
    End Function

    Private Function getBudgets() As Object
        Dim budgetLevels As New StringBuilder()

        budgetLevels.Append("<div Class='item' data-value='1'> $" & Format(Int(League.SalaryCap * 0.005), "0,000") & "</div>")
        budgetLevels.Append("<div Class='item' data-value='2'> $" & Format(Int(League.SalaryCap * 0.01), "0,000") & "</div>")
        budgetLevels.Append("<div Class='item' data-value='3'> $" & Format(Int(League.SalaryCap * 0.015), "0,000") & "</div>")
        budgetLevels.Append("<div Class='item' data-value='4'> $" & Format(Int(League.SalaryCap * 0.02), "0,000") & "</div>")
        budgetLevels.Append("<div Class='item' data-value='5'> $" & Format(Int(League.SalaryCap * 0.025), "0,000") & "</div>")

        Return budgetLevels.ToString
    End Function

    Public Function loadChangeBudget(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim newBudget As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim budget As Integer
        Dim remaining As String

        budget = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        TeamList.Item(League.TeamLoaded).TrainingStaff = budget

        'now calculate remaining owner budget
        remaining = CalculateBudget()

        'show them the remaining budget
        webui.html("#budget", "<h3 style='color:white'><i class='file invoice dollar icon' style='color:white'></i> <b>Remaining Budget:</b> $" & remaining & "</h3>", False)

        If lBudgetStatus < 0 And TeamList.Item(League.TeamLoaded).TrainingStaff > 1 Then 'too much staff - over budget
            'warn the dropdown
            newBudget.Add("overbudget", "Y")
            newBudget.Add("settraining", budget - 1)
        Else
            newBudget.Add("overbudget", "N")
            newBudget.Add("settraining", budget)
        End If

        Return newBudget
    End Function

    Public Function loadBecomeCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'when user hits the button
        Dim newCoach As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim iValue As Integer
        Dim iExtension As Integer

        'get the coaches info first
        iFound = TeamList.Item(League.TeamLoaded).GMID

        'make sure the GM is not human
        If iFound > 0 Then
            If NonPlayerList.Item(iFound).IsHuman = True Then
                'can't sign them, use trades or let them be fa and have user
                'sign them away...
            End If
        End If

        intCoach = TeamList.Item(League.TeamLoaded).GMID

        'calculate offer
        iValue = 0
        iValue = (NonPlayerList.Item(intCoach).GetWins(1) - NonPlayerList.Item(intCoach).GetLosses(1)) * 10000

        If iValue > 2000000 Then
            iValue = 2000000
        ElseIf iValue < -2000000 Then
            iValue = -2000000
        End If

        iValue += NonPlayerList.Item(intCoach).GetExperience(1) * 50000
        iValue += NonPlayerList.Item(intCoach).GetTitles(1) * 250000
        iValue += NonPlayerList.Item(intCoach).GetPlayoffs(1) * 10000

        iValue += NonPlayerList.Item(intCoach).GetStrategy(1) / 100 * 750000
        iValue += NonPlayerList.Item(intCoach).GetEvalOff(1) / 100 * 400000
        iValue += NonPlayerList.Item(intCoach).GetEvalDef(1) / 100 * 400000
        iValue += NonPlayerList.Item(intCoach).GetEvalPot(1) / 100 * 400000
        iValue += NonPlayerList.Item(intCoach).GetDevPlayer(1) / 100 * 400000

        'e. Coaching Level Multiplier
        If NonPlayerList.Item(intCoach).CoachLevel = 1 Then
            iValue = iValue * 1
        ElseIf NonPlayerList.Item(intCoach).CoachLevel = 2 Then
            iValue = Int(iValue * 0.5)
        ElseIf NonPlayerList.Item(intCoach).CoachLevel = 3 Then
            iValue = Int(iValue * 0.35)
        ElseIf NonPlayerList.Item(intCoach).CoachLevel = 4 Then
            iValue = Int(iValue * 0.25)
        End If

        'IF NCAA or EURO ADJUST VALUE DOWNWARD
        If League.TeamLoaded > 32 And League.TeamLoaded <= 64 Then
            'f. NCAA Player Salary Adjustment
            iValue = Int(iValue * 0.05)

            'g. Verify top and bottom NCAA player salary limits
            If iValue >= 100000 Then
                iValue = 100000
            ElseIf iValue <= 25000 Then
                iValue = 25000
            End If
        ElseIf League.TeamLoaded > 64 Then
            'h. Euro Player Salary Adjustment
            iValue = Int(iValue * 0.25)

            'i. Verify Euro player salary lower limits
            If iValue <= 50000 Then
                iValue = 50000
            End If
        End If

        '(27) Set player's initial demand
        If NonPlayerList.Item(iFound).Greed >= 7 Then
            iExtension = 15
        Else
            iExtension = 8
        End If

        '(28) calculate contract
        lContract = Int(iValue * (1 + iExtension / 100))

        'setting these up if/when we negotiate directly to user
        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = 3 Then
            webui.html("#becomecoachtext", "<div class='description'>You are about to name yourself as the head coach of your basketball team. If you wish to do so you will be assigned a salary of " & Format(lContract, "$0,000") & " per season for three years. If you wish to name yourself coach, click the 'Accept' button or click 'Cancel' to return to the coach office screen.</div>", False)
            newCoach.Add("active", "Y")
        Else
            webui.html("#becomecoachtext", "<div class='description'>You are about to name yourself as the head coach of your basketball team. If you wish to do so you will be assigned a salary of " & Format(lContract, "$0,000") & " per season for three years. If you wish to name yourself coach, email the contract information to your commissioner.</div>", False)
            newCoach.Add("active", "N")
        End If

        Return newCoach
    End Function

    Public Function loadAcceptBecomeCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim tran As New clsTransaction
        Dim lstParams As New List(Of DataAccess.insertParameterSQLite)
        Dim str As String
        Dim i As Integer
        Dim lTotal As Integer
        Dim sPosition As String

        intYears = 3

        lTotal = 0
        For i = 1 To intYears
            NonPlayerList.Item(iFound).SetContractYear(lContract, i)
            lTotal += lContract
        Next

        NonPlayerList.Item(iFound).ContractYears = intYears
        NonPlayerList.Item(iFound).Attitude = 100

        NonPlayerList.Item(iFound).TeamID = League.TeamLoaded
        NonPlayerList.Item(iFound).IsCoach = True
        TeamList.Item(League.TeamLoaded).SetCoachID(iFound, 1)

        sPosition = "head coach"

        'execute the signing
        str = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have named GM " & NonPlayerList.Item(iFound).GetFirstName & " " & NonPlayerList.Item(iFound).GetLastName & " as their " & sPosition
        sTransaction = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have named GM <a nonplayerID=" & NonPlayerList.Item(iFound).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(iFound).GetFirstName & " " & NonPlayerList.Item(iFound).GetLastName & "</a> as their " & sPosition

        tran = New clsTransaction
        tran.GameDate = League.GameDate
        tran.TeamID = TeamList.Item(League.TeamLoaded).TeamID
        tran.Season = League.SeasonID
        tran.SetAction(sTransaction)
        TransactionList.Add(tran)

        str = ""

        'MediaNews Generation Code here ====================================
        'a. Create story
        If NonPlayerList.Item(iFound).GetExperience(League.LeagueLoaded) = 0 Then
            str = "never coached a game at this level"
        Else
            str = NonPlayerList.Item(iFound).GetExperience(League.LeagueLoaded) & " years experience coaching"
        End If

        If TeamList.Item(League.TeamLoaded).GetCoachID(2) > 0 Then
            str = TeamList.Item(League.TeamLoaded).GetTeamName & " general manager " & NonPlayerList.Item(iFound).GetFirstName & " " & NonPlayerList.Item(iFound).GetLastName & " decided he found the best candidate for the head coaching vacancy...himself. " & NonPlayerList.Item(iFound).GetLastName & ", who has " & str & ", says he's up to the challenge. 'I decided that at this point the best thing for the team was to have someone who is familiar with this roster on the bench and nobody is more familiar with the roster than I am since I'm the guy who puts it together.<br><br>Time will tell if this was a wise move for the " & TeamList.Item(League.TeamLoaded).GetTeamName & " and one has to wonder if roster familiarity was the criteria then why was top assistant " & NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(2)).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(2)).GetLastName & " not given a shot in the head seat. However, team owner " & TeamList.Item(League.TeamLoaded).GetOwnerName & " is standing behind the decision. 'I have all the confidence in the world in " & NonPlayerList.Item(iFound).GetFirstName & " and I'm behind him 100%."
        Else 'new GM and no Head coach
            str = TeamList.Item(League.TeamLoaded).GetTeamName & " general manager " & NonPlayerList.Item(iFound).GetFirstName & " " & NonPlayerList.Item(iFound).GetLastName & " decided he found the best candidate for the head coaching vacancy...himself. " & NonPlayerList.Item(iFound).GetLastName & ", who has " & str & ", says he's up to the challenge. 'I decided that at this point the best thing for the team was to have someone who is familiar with this roster on the bench and nobody is more familiar with the roster than I am since I'm the guy who puts it together.<br><br>Time will tell if this was a wise move for the " & TeamList.Item(League.TeamLoaded).GetTeamName & ". However, team owner " & TeamList.Item(League.TeamLoaded).GetOwnerName & " is standing behind the decision. 'I have all the confidence in the world in " & NonPlayerList.Item(iFound).GetFirstName & " and I'm behind him 100%."
        End If

        lstParams = New List(Of DataAccess.insertParameterSQLite)
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@StoryType", .value = 0})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@StoryValue", .value = 6})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Title", .value = "Double duty for " & NonPlayerList.Item(iFound).GetLastName & " as new " & TeamList.Item(League.TeamLoaded).GetTeamName & " coach"})

        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Story", .value = str})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@RefID", .value = 0})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@MainTeam", .value = League.TeamLoaded})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@SecondTeam", .value = 0})
        lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@MainPlayer", .value = iFound})

        'b. which league?
        If League.TeamLoaded <= League.NumTeams Then
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@League", .value = 1})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(League.TeamLoaded).DivisionID})
        ElseIf League.TeamLoaded <= 64 Then
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@League", .value = 2})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(League.TeamLoaded).DivisionID})
        Else
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@League", .value = 3})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Division", .value = GetEuroDivision(League.TeamLoaded)})
        End If

        'c. insert story
        str = "INSERT INTO MediaNews (Day, StoryType, StoryValue, Title, Story, RefID, MainTeam, SecondTeam, MainPlayer, League, Division) VALUES (@Day, @StoryType, @StoryValue, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @MainPlayer, @League, @Division)"
        g_gameDB.preparedInsert(str, lstParams, Nothing)

        webui.GoToPage("staff.html", True)

        Return Nothing
    End Function

    Public Function loadFireCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'when user hits the button
        Dim newCoach As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        intPosition = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        'get the coaches info first
        intCoach = TeamList.Item(League.TeamLoaded).GetCoachID(intPosition)

        'calculate buyout
        lBuyout = 0

        If League.GameDate < 134 Then 'buyout whole cost
            lBuyout = NonPlayerList.Item(intCoach).GetContractYear(1)
        ElseIf League.GameDate <= 305 Then 'give a partial buyout
            lBuyout = Int(((173 - (League.GameDate - 133)) / 172) * NonPlayerList.Item(intCoach).GetContractYear(1))
        End If

        'add in any other contract obligations
        If NonPlayerList.Item(intCoach).ContractYears > 1 Then
            For i As Integer = 2 To NonPlayerList.Item(intCoach).ContractYears
                lBuyout += NonPlayerList.Item(intCoach).GetContractYear(i)
            Next
        End If

        'setting these up if/when we negotiate directly to user
        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = 3 Then
            webui.html("#firecoachtext", "<div class='description'>You are about to fire " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & ". This will cost your team $" & Format(lBuyout, "0,000") & " to buy out his contract. If you wish to fire the coach, click <b><i>Accept</i></b>. Be aware this could impact your job status negatively depending on how ownership feels about the buyout. If you have changed your mind, click <b><i>Cancel</i></b> and you will not be charged.</div>", False)
            newCoach.Add("active", "Y")
        Else
            webui.html("#firecoachtext", "<div class='description'>You are about to fire " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & ". This will cost your team $" & Format(lBuyout, "0,000") & " to buy out his contract. Be aware this could impact your job status negatively depending on how ownership feels about the buyout. If you wish to fire the coach, please email your commissioner.</div>", False)
            newCoach.Add("active", "N")
        End If

        Return newCoach
    End Function

    Public Function loadAcceptFireCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim tran As New clsTransaction
        Dim lstParams As New List(Of DataAccess.insertParameterSQLite)
        Dim str As String
        Dim sBack As String
        Dim sTemp As String
        Dim i As Integer

        'execute the release
        str = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have fired " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " from their coaching staff!"
        sTransaction = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have fired <a nonplayerID=" & NonPlayerList.Item(intCoach).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & "</a> from their coaching staff!"

        'remove them from assigned staff position
        If TeamList.Item(League.TeamLoaded).GMID <> NonPlayerList.Item(intCoach).NonPlayerID Then
            NonPlayerList.Item(intCoach).TeamID = 0
            NonPlayerList.Item(intCoach).FireRating = 0
            NonPlayerList.Item(intCoach).ContractYears = 0
            NonPlayerList.Item(intCoach).SetChancesLeft(-1, League.TeamLoaded)
            For i = 1 To 7
                NonPlayerList.Item(intCoach).SetContractYear(0, i)
            Next
        Else
            NonPlayerList.Item(intCoach).IsCoach = False
        End If

        TeamList.Item(League.TeamLoaded).SetCoachID(0, intPosition)

        'See if owner gets PO'd
        With NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID)
            If TeamList.Item(League.TeamLoaded).OwnerSpend = 1 Then 'very frugal
                If lBuyout > (League.SalaryCap * 0.1) Then
                    .FireRating += 2
                ElseIf lBuyout > 1000000 Then
                    .FireRating += 1
                End If
            ElseIf TeamList.Item(League.TeamLoaded).OwnerSpend = 2 Then 'somewhat frugal
                If lBuyout > (League.SalaryCap * 0.2) Then
                    .FireRating += 2
                ElseIf lBuyout > 1000000 Then
                    .FireRating += 1
                End If
            ElseIf TeamList.Item(League.TeamLoaded).OwnerSpend = 3 Then 'average
                If lBuyout > (League.SalaryCap * 0.2) Then
                    .FireRating += 2
                ElseIf lBuyout > (League.SalaryCap * 0.1) Then
                    .FireRating += 1
                End If
            ElseIf TeamList.Item(League.TeamLoaded).OwnerSpend = 4 Then 'somewhat liberal
                If lBuyout > (League.SalaryCap * 0.35) Then
                    .FireRating += 2
                ElseIf lBuyout > (League.SalaryCap * 0.2) Then
                    .FireRating += 1
                End If
            ElseIf TeamList.Item(League.TeamLoaded).OwnerSpend = 5 Then 'very liberal
                If lBuyout > (League.SalaryCap * 0.5) Then
                    .FireRating += 2
                ElseIf lBuyout > (League.SalaryCap * 0.25) Then
                    .FireRating += 1
                End If
            End If
        End With

        'MediaNews Generation Code here ====================================
        'FIRE HEAD COACH Code here ====================================
        'a. Create story
        If intPosition = 1 Then
            'change gm fire rating
            NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID).FireRating -= 1
            sBack = TeamList.Item(League.TeamLoaded).GetTeamName & " general manager " & NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID).GetFirstName & " " & NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID).GetLastName & " fired head coach " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " earlier today. He commented 'This was not an easy decision to make. " & NonPlayerList.Item(intCoach).GetFirstName & " worked very hard with this team and we appreciate the effort but we felt it was time to go in another direction'.<br><br>"

            'b. insert story into db
            lstParams = New List(Of DataAccess.insertParameterSQLite)
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@StoryType", .value = 0})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@StoryValue", .value = 6})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Title", .value = TeamList.Item(League.TeamLoaded).GetTeamName & " axe " & NonPlayerList.Item(intCoach).GetLastName})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Story", .value = sBack})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@RefID", .value = 0})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@MainTeam", .value = League.TeamLoaded})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@SecondTeam", .value = 0})
            lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@MainPlayer", .value = NonPlayerList.Item(intCoach).NonPlayerID})

            'c. which league?
            If League.TeamLoaded <= League.NumTeams Then
                lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@League", .value = 1})
                lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(League.TeamLoaded).DivisionID})
            ElseIf League.TeamLoaded <= 64 Then
                lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@League", .value = 2})
                lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Division", .value = TeamList.Item(League.TeamLoaded).DivisionID})
            Else
                lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@League", .value = 3})
                lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Division", .value = GetEuroDivision(League.TeamLoaded)})
            End If

            sTemp = "INSERT INTO MediaNews (Day, StoryType, StoryValue, Title, Story, RefID, MainTeam, SecondTeam, MainPlayer, League, Division) VALUES (@Day, @StoryType, @StoryValue, @Title, @Story, @RefID, @MainTeam, @SecondTeam, @MainPlayer, @League, @Division)"
            g_gameDB.preparedInsert(sTemp, lstParams, Nothing)

            'reset attitude for all team players
            For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
                PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i)).AttitudeC = 100
            Next
        End If

        If NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID).FireRating < 0 Then NonPlayerList.Item(TeamList.Item(League.TeamLoaded).GMID).FireRating = 0

        'Release Code here ====================================
        tran = New clsTransaction
        tran.GameDate = League.GameDate
        tran.TeamID = TeamList.Item(League.TeamLoaded).TeamID
        tran.Season = League.SeasonID
        tran.SetAction(sTransaction)
        TransactionList.Add(tran)

        webui.GoToPage("staff.html", True)

        Return Nothing
    End Function

    Public Function loadPromoteCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'when user hits the button
        Dim newCoach As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        intPosition = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        'get the coaches info first
        intCoach = TeamList.Item(League.TeamLoaded).GetCoachID(intPosition)

        'setting these up if/when we negotiate directly to user
        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = 3 Then
            webui.html("#promotecoachtext", "<div class='description'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " is very interested in the promotion and gladly will accept it. If you wish to promote the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
            newCoach.Add("active", "Y")
        Else
            webui.html("#promotecoachtext", "<div class='description'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " is very interested in the promotion and gladly will accept it. If you wish to promote the coach, email your commissioner.</div>", False)
            newCoach.Add("active", "N")
        End If

        Return newCoach
    End Function

    Public Function loadAcceptPromoteCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'promote them in team file
        Dim tran As New clsTransaction
        Dim str As String
        Dim sPosition As String

        TeamList.Item(League.TeamLoaded).SetCoachID(0, intPosition)
        TeamList.Item(League.TeamLoaded).SetCoachID(intCoach, intPosition - 1)

        NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude + 10
        If NonPlayerList.Item(intCoach).Attitude > 100 Then NonPlayerList.Item(intCoach).Attitude = 100

        sPosition = ""

        If intPosition - 1 = 1 Then
            sPosition = "head coach"
        ElseIf intPosition - 1 = 2 Then
            sPosition = "1st assistant coach"
        ElseIf intPosition - 1 = 3 Then
            sPosition = "2nd assistant coach"
        ElseIf intPosition - 1 = 4 Then
            sPosition = "3rd assistant coach"
        End If

        str = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have promoted " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " to the position of " & sPosition
        sTransaction = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have promoted <a nonplayerID=" & NonPlayerList.Item(intCoach).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & "</a> to the position of " & sPosition

        tran = New clsTransaction
        tran.GameDate = League.GameDate
        tran.TeamID = TeamList.Item(League.TeamLoaded).TeamID
        tran.Season = League.SeasonID
        tran.SetAction(sTransaction)
        TransactionList.Add(tran)

        webui.GoToPage("staff.html", True)

        Return Nothing
    End Function

    Public Function loadDemoteCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'when user hits the button
        Dim newCoach As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        intPosition = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        'get the coaches info first
        intCoach = TeamList.Item(League.TeamLoaded).GetCoachID(intPosition)

        'setting these up if/when we negotiate directly to user
        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = 3 Then
            If ((NonPlayerList.Item(intCoach).CoachLevel) - (intPosition + 1)) >= -1 And NonPlayerList.Item(intCoach).GetWins(1) < 75 Then
                webui.html("#demotecoachtext", "<div class='description'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " is regretfully willing to accept this demotion in the coaching hierarchy however he wants you to know that the idea of demoting him has caused him some grief and following through will certainly hurt his attitude in the short run. If you wish to demote the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                intSituation = 0
                NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude - 10
            Else
                webui.html("#demotecoachtext", "<div class='description'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " is unwilling to accept this demotion in the coaching hierarchy. He wants you to know that the idea of demoting him has upset him and if you follow through with it then he will likely quit and you will be forced to buyout 75% of his entire contract. If you wish to demote the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                intSituation = 1
                NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude - 15
            End If

            newCoach.Add("active", "Y")
        Else
            If ((NonPlayerList.Item(intCoach).CoachLevel) - (intPosition + 1)) >= -1 And NonPlayerList.Item(intCoach).GetWins(1) < 75 Then
                webui.html("#demotecoachtext", "<div class='description'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " is regretfully willing to accept this demotion in the coaching hierarchy however he wants you to know that the idea of demoting him has caused him some grief and following through will certainly hurt his attitude in the short run. If you wish to demote the coach, please email your commissioner.</div>", False)
                intSituation = 0
                NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude - 10
            Else
                webui.html("#demotecoachtext", "<div class='description'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " is unwilling to accept this demotion in the coaching hierarchy. He wants you to know that the idea of demoting him has upset him and if you follow through with it then he will likely quit and you will be forced to buyout 75% of his entire contract. If you wish to demote the coach, please email your commissioner.</div>", False)
                intSituation = 1
                NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude - 15
            End If

            newCoach.Add("active", "N")
        End If

        If NonPlayerList.Item(intCoach).Attitude < 0 Then NonPlayerList.Item(intCoach).Attitude = 0

        Return newCoach
    End Function


    Public Function loadAcceptDemoteCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'demote them in team file
        Dim tran As New clsTransaction
        Dim str As String
        Dim sPosition As String
        Dim i As Integer
        Dim lstParams As New List(Of DataAccess.insertParameterSQLite)


        sPosition = ""

        If intSituation = 0 Then
            TeamList.Item(League.TeamLoaded).SetCoachID(0, intPosition)
            TeamList.Item(League.TeamLoaded).SetCoachID(intCoach, intPosition + 1)
            NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude - 10
        Else
            TeamList.Item(League.TeamLoaded).SetCoachID(0, intPosition)
            TeamList.Item(League.TeamLoaded).SetCoachID(intCoach, intPosition + 1)
            NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude - 20


            If RandomRange(1, 100) <= (100 - NonPlayerList.Item(intCoach).Attitude + 40) Then
                'they quit
                TeamList.Item(League.TeamLoaded).SetCoachID(0, intPosition + 1)
                NonPlayerList.Item(intCoach).TeamID = 0
                NonPlayerList.Item(intCoach).SetChancesLeft(0, League.TeamLoaded)
                NonPlayerList.Item(intCoach).FireRating = 0
                NonPlayerList.Item(intCoach).ContractYears = 0
                Dim lGarbage As Integer
                lGarbage = 0
                For i = 1 To 7
                    lGarbage = lGarbage + NonPlayerList.Item(intCoach).GetContractYear(i)
                    NonPlayerList.Item(intCoach).SetContractYear(0, i)
                Next

                If TeamList.Item(League.TeamLoaded).GMID = UserLoaded Then
                    'add insert here
                    lstParams = New List(Of DataAccess.insertParameterSQLite)
                    lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = 0})
                    lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "coachquit"})
                    lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = 1})
                    lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@UserID", .value = intCoach})
                    lstParams.Add(New DataAccess.insertParameterSQLite With {.name = "@Taken", .value = False})
                    str = "INSERT INTO Calls ([From], Subject, Day, UserID, Taken) VALUES (@From, @Subject, @Day, @UserID, @Taken)"
                    g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).preparedInsert(str, lstParams, Nothing)
                End If
            End If
        End If

        If intPosition + 1 = 1 Then
            sPosition = "head coach"
        ElseIf intPosition + 1 = 2 Then
            sPosition = "1st assistant coach"
        ElseIf intPosition + 1 = 3 Then
            sPosition = "2nd assistant coach"
        ElseIf intPosition + 1 = 4 Then
            sPosition = "3rd assistant coach"
        End If

        str = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have demoted " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & " to the position of " & sPosition
        sTransaction = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have demoted <a nonplayerID=" & NonPlayerList.Item(intCoach).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & "</a> to the position of " & sPosition

        tran = New clsTransaction
        tran.GameDate = League.GameDate
        tran.TeamID = TeamList.Item(League.TeamLoaded).TeamID
        tran.Season = League.SeasonID
        tran.SetAction(sTransaction)
        TransactionList.Add(tran)

        If NonPlayerList.Item(intCoach).Attitude < 0 Then NonPlayerList.Item(intCoach).Attitude = 0

        webui.GoToPage("staff.html", True)

        Return Nothing
    End Function

    Public Function loadNegotiateCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'when user hits the button
        Dim newCoach As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim iValue As Integer
        Dim iExtension As Integer
        Dim str As String

        intPosition = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        'get the coaches info first
        intCoach = TeamList.Item(League.TeamLoaded).GetCoachID(intPosition)

        If NonPlayerList.Item(intCoach).IsHuman = True Then
            'calculate offer
            iValue = 0
            iValue = (NonPlayerList.Item(intCoach).GetWins(1) - NonPlayerList.Item(intCoach).GetLosses(1)) * 10000

            If iValue > 2000000 Then
                iValue = 2000000
            ElseIf iValue < -2000000 Then
                iValue = -2000000
            End If

            iValue += NonPlayerList.Item(intCoach).GetExperience(1) * 50000
            iValue += NonPlayerList.Item(intCoach).GetTitles(1) * 250000
            iValue += NonPlayerList.Item(intCoach).GetPlayoffs(1) * 10000

            iValue += NonPlayerList.Item(intCoach).GetStrategy(1) / 100 * 750000
            iValue += NonPlayerList.Item(intCoach).GetEvalOff(1) / 100 * 400000
            iValue += NonPlayerList.Item(intCoach).GetEvalDef(1) / 100 * 400000
            iValue += NonPlayerList.Item(intCoach).GetEvalPot(1) / 100 * 400000
            iValue += NonPlayerList.Item(intCoach).GetDevPlayer(1) / 100 * 400000

            'e. Coaching Level Multiplier
            If NonPlayerList.Item(intCoach).CoachLevel = 1 Then
                iValue = iValue * 1
            ElseIf NonPlayerList.Item(intCoach).CoachLevel = 2 Then
                iValue = Int(iValue * 0.5)
            ElseIf NonPlayerList.Item(intCoach).CoachLevel = 3 Then
                iValue = Int(iValue * 0.35)
            ElseIf NonPlayerList.Item(intCoach).CoachLevel = 4 Then
                iValue = Int(iValue * 0.25)
            End If

            'IF NCAA or EURO ADJUST VALUE DOWNWARD
            If League.TeamLoaded > 32 And League.TeamLoaded <= 64 Then
                'f. NCAA Player Salary Adjustment
                iValue = Int(iValue * 0.05)

                'g. Verify top and bottom NCAA player salary limits
                If iValue >= 100000 Then
                    iValue = 100000
                ElseIf iValue <= 25000 Then
                    iValue = 25000
                End If
            ElseIf League.TeamLoaded > 64 Then
                'h. Euro Player Salary Adjustment
                iValue = Int(iValue * 0.25)

                'i. Verify Euro player salary lower limits
                If iValue <= 50000 Then
                    iValue = 50000
                End If
            End If

            '(27) Set player's initial demand
            If NonPlayerList.Item(intCoach).Greed >= 7 Then
                iExtension = 15
            Else
                iExtension = 8
            End If

            sCoach = NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName
            sReply = " "
            sMood = " "
            sDemand = " "
            lContract = Int(iValue * (1 + iExtension / 100))
            intYears = 1

            If NonPlayerList.Item(intCoach).GetContractYear(3) > 0 Then
                'too long, cut them off from negotiating
                newCoach.Add("active", "N")
                sReply = "You cannot extend this contract at this time"
            Else
                newCoach.Add("active", "Y")
            End If

            webui.html("#negotiatecoachtext", "<div class='description'><b>Coach :</b> " & sCoach & "<br /><b>Mood :</b> " & sMood & "<br /><b>Demand :</b> " & sDemand & "<br /><b>Reply :</b> " & sReply & "</div>", False)

            str = "<div class='ui disabled right labeled input'><label for='amount' class='ui label' style='background-color:#1B1C1D'><i class='money check alternate inverted icon'></i></label><input type='text' value='" & lContract & "' id='txtcontract' style='background-color:#333333; color:white'><div class='ui basic inverted label'>salary per year</div></div><br /><br />"
            str &= "<div class='ui disabled right labeled input'><label for='years' class='ui label' style='background-color:#1B1C1D'><i class='clock inverted icon'></i></label><input type='text' value='1' id='txtyears' style='background-color:#333333; color:white'><div class='ui basic inverted label'>years</div></div>"
            webui.html("#negactions", str & "", False)
        Else
            sReply = " "

            Dim bContinue As Boolean = GetDemand()

            lLastOffer = 0
            lContract = 0
            intYears = 0
            If bContinue = True Then
                newCoach.Add("active", "Y")
            Else
                newCoach.Add("active", "N")
            End If

            webui.html("#negotiatecoachtext", "<div class='description'><b>Coach :</b> " & sCoach & "<br /><b>Mood :</b> " & sMood & "<br /><b>Demand :</b> " & sDemand & "<br /><b>Reply :</b> " & sReply & "</div>", False)

            str = "<div class='ui right labeled input'><label for='amount' class='ui label' style='background-color:#1B1C1D'><i class='money check alternate inverted icon'></i></label><input type='text' placeholder='Amount' value='0' id='txtcontract' style='background-color:#333333; color:white'><div class='ui basic inverted label'>salary per year</div></div><br /><br />"
            str &= "<div class='ui right labeled input'><label for='years' class='ui label' style='background-color:#1B1C1D'><i class='clock inverted icon'></i></label><input type='text' placeholder='Years' value='0' id='txtyears' style='background-color:#333333; color:white'><div class='ui basic inverted label'>years</div></div>"
            webui.html("#negactions", str & "", False)
        End If

        Return newCoach
    End Function

    Public Function loadAcceptNegotiateCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        'when user hits the button
        Dim negResult As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim bContinue As Boolean
        Dim tran As New clsTransaction

        bContinue = True

        lContract = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        intYears = HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing)

        If intYears > 5 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot offer more than a 5 year extension')")
            bContinue = False
        ElseIf intYears = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot offer a 0 year extension')")
            bContinue = False
        End If

        If lContract = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot offer a $0 contract')")
            bContinue = False
        End If

        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = 3 Then
            'check to see if human...if not override
            If (NonPlayerList.Item(intCoach).IsHuman = True) Then
                bContinue = True
            End If

            If bContinue = True Then
                'figure out if offer is acceptable or not by using demand and negotiating count variables
                If NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) > 1 Then
                    'don't accept their offer just yet
                    If lContract < NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) Or intYears < NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) Then 'see if we adjust our demands
                        'adjust demands
                        UpdateDemand()
                        GetDemand()
                        webui.html("#negotiatecoachtext", "<div class='description'><b>Coach :</b> " & sCoach & "<br /><b>Mood :</b> " & sMood & "<br /><b>Demand :</b> " & sDemand & "<br /><b>Reply :</b> " & sReply & "</div>", False)
                        bContinue = False
                    Else
                        bContinue = True 'we have to accept or reject here based on the final offer
                    End If
                Else
                    If lContract < NonPlayerList.Item(intCoach).GetMinimumAccepting(League.TeamLoaded) Or intYears < NonPlayerList.Item(intCoach).GetMinimumYears(League.TeamLoaded) Then
                        'soft no built into our evaluation system here
                        'don't accept their offer just yet - reject!
                        bContinue = False
                        NonPlayerList.Item(intCoach).SetChancesLeft(0, League.TeamLoaded)
                        sReply = "Sorry, that offer just isn't acceptable."
                        GetDemand()
                        webui.html("#negotiatecoachtext", "<div class='description'><b>Coach :</b> " & sCoach & "<br /><b>Mood :</b> " & sMood & "<br /><b>Demand :</b> " & sDemand & "<br /><b>Reply :</b> " & sReply & "</div>", False)
                    Else
                        bContinue = True 'we have to accept or reject here based on the final offer
                    End If
                End If
            End If

            If bContinue = True Then
                'accept their offer!
                Dim lTotal As Integer
                Dim i As Integer
                lTotal = 0
                bExtended = True
                sReply = "I accept your offer!"
                webui.html("#negotiatecoachtext", "<div class='description'><b>Coach :</b> " & sCoach & "<br /><b>Mood :</b> " & sMood & "<br /><b>Demand :</b> " & sDemand & "<br /><b>Reply :</b> " & sReply & "</div>", False)
                For i = 1 To intYears
                    NonPlayerList.Item(intCoach).SetContractYear(lContract, NonPlayerList.Item(intCoach).ContractYears + i)
                    lTotal += lContract
                Next
                NonPlayerList.Item(intCoach).ContractYears = NonPlayerList.Item(intCoach).ContractYears + intYears

                NonPlayerList.Item(intCoach).Attitude = NonPlayerList.Item(intCoach).Attitude + 30
                If NonPlayerList.Item(intCoach).Attitude > 100 Then
                    NonPlayerList.Item(intCoach).Attitude = 100
                End If
                'execute extension
                Dim str As String
                str = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have extended the contract of " & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName
                sTransaction = "The " & TeamList.Item(League.TeamLoaded).GetTeamName & " have extended the contract of <a nonplayerID=" & NonPlayerList.Item(intCoach).NonPlayerID & " class='nonplayer-link'>" & NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName & "</a>"

                tran = New clsTransaction
                tran.GameDate = League.GameDate
                tran.TeamID = TeamList.Item(League.TeamLoaded).TeamID
                tran.Season = League.SeasonID
                tran.SetAction(sTransaction)
                TransactionList.Add(tran)

                'EXTEND COACH Code here ===========================================
                negResult.Add("active", "N")
            Else
                If NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) > 0 Then
                    negResult.Add("active", "Y")
                Else
                    negResult.Add("active", "N")
                End If
            End If
        Else
            'they are never negotiating... user must email contracts
            g_webUI.executeJavaScript("_e.include.msgboxToast('To make this contract offer please email your commissioner with the appropriate details')")
        End If

        Return negResult
    End Function

    Public Function loadCloseNegotiateCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        If bExtended = True Then
            webui.GoToPage("staff.html", True)
        End If

        Return Nothing
    End Function

    Private Function GetDemand() As Boolean
        Dim bReturn As Boolean

        sCoach = NonPlayerList.Item(intCoach).GetFirstName & " " & NonPlayerList.Item(intCoach).GetLastName
        If NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) >= 4 Then
            sMood = "excellent"
        ElseIf NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) >= 2 Then
            sMood = "fair"
        ElseIf NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) = 1 Then
            sMood = "impatient"
        ElseIf NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) = 0 Then
            sMood = "angry"
        End If

        If NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) > 0 Then
            If NonPlayerList.Item(intCoach).ContractYears <= 2 And NonPlayerList.Item(intCoach).TeamID <= 32 Then
                Dim lAvg As Integer
                lAvg = NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded)
                If lAvg < NonPlayerList.Item(intCoach).GetContractYear(1) Then
                    lAvg = Int(NonPlayerList.Item(intCoach).GetContractYear(1) * 1.025)
                    NonPlayerList.Item(intCoach).SetCurrentDemand(lAvg, League.TeamLoaded)
                End If
                sDemand = "$" & Format(lAvg, "0,000") & " / " & NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) & " years"
                bReturn = True
            Else
                sDemand = "I am not interested in an extension now."
                bReturn = False
            End If
        Else
            sReply = "Forget it, you had your chance."
            sDemand = " "
            bReturn = False
        End If

        Return bReturn
    End Function

    Private Sub UpdateDemand()
        'compare what we got to what demand they have
        Dim iChanges As Integer
        iChanges = 0

        If lContract < NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) Then
            If lContract >= (NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) * 0.9) Then
                NonPlayerList.Item(intCoach).SetCurrentDemand(Int(NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) - ((NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) - NonPlayerList.Item(intCoach).GetMinimumAccepting(League.TeamLoaded)) * 0.5)), League.TeamLoaded)
                If lContract > NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) Then
                    NonPlayerList.Item(intCoach).SetCurrentDemand(Int(lContract * 1.05), League.TeamLoaded)
                End If
            ElseIf lContract >= (NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) * 0.75) Then
                iChanges = 1
                NonPlayerList.Item(intCoach).SetCurrentDemand(Int(NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) - ((NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) - NonPlayerList.Item(intCoach).GetMinimumAccepting(League.TeamLoaded)) * 0.25)), League.TeamLoaded)
                If lContract > NonPlayerList.Item(intCoach).GetCurrentDemand(League.TeamLoaded) Then
                    NonPlayerList.Item(intCoach).SetCurrentDemand(Int(lContract * 1.05), League.TeamLoaded)
                End If
            Else
                iChanges = 2
            End If

            If lContract < (lLastOffer * 1.1) Then
                iChanges = 2
            End If
            lLastOffer = lContract
        Else
            'offered more, moving forward - drop attitude
            NonPlayerList.Item(intCoach).SetCurrentDemand(lContract, League.TeamLoaded)
            iChanges = -1
        End If

        If intYears < NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) Then
            If (intYears - NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded)) = -1 Then 'if 1 year under mark then ask for 1 yr lower
                'ask for 1 year less
                If NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) > NonPlayerList.Item(intCoach).GetMinimumYears(League.TeamLoaded) Then
                    NonPlayerList.Item(intCoach).SetYearsDemand(NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) - 1, League.TeamLoaded)
                End If
            ElseIf (intYears - NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded)) = -2 Then 'if 2 year under mark then ask for 1 yr lower
                iChanges = iChanges + 1
                'ask for 1 year less
                If NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) > NonPlayerList.Item(intCoach).GetMinimumYears(League.TeamLoaded) + 1 Then
                    NonPlayerList.Item(intCoach).SetYearsDemand(NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded) - 1, League.TeamLoaded)
                End If
            ElseIf (intYears - NonPlayerList.Item(intCoach).GetYearsDemand(League.TeamLoaded)) <= -3 Then 'if 3 year under mark then add to difficulty
                iChanges = iChanges + 2
            End If
        End If

        If NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) >= 4 Then
            If iChanges > 3 Then
                NonPlayerList.Item(intCoach).SetChancesLeft(NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) - 2, League.TeamLoaded)
                sReply = "That's a pathetic and insulting offer."
            Else
                NonPlayerList.Item(intCoach).SetChancesLeft(NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) - 1, League.TeamLoaded)
                sReply = "Not bad for a start but how about this?"
            End If
        ElseIf NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) = 2 Then
            If iChanges > 1 Then
                NonPlayerList.Item(intCoach).SetChancesLeft(NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) - 1, League.TeamLoaded)
                sReply = "No, that's no good, it's not what I'm looking for."
            Else
                sReply = "Well, not bad but how about more like this?"
            End If
        Else
            If iChanges = 2 Or iChanges = 3 Then
                NonPlayerList.Item(intCoach).SetChancesLeft(NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) - 1, League.TeamLoaded)
                sReply = "No, that's no good, it's not what I'm looking for."
            ElseIf iChanges > 3 Then
                NonPlayerList.Item(intCoach).SetChancesLeft(NonPlayerList.Item(intCoach).GetChancesLeft(League.TeamLoaded) - 2, League.TeamLoaded)
                sReply = "You're wasting time with that garbage offer."
            Else
                sReply = "Well, not bad but how about more like this?"
            End If
        End If
    End Sub

    Public Function loadViewCoaches(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        webui.GoToPage("coachFA.html", True)

        Return Nothing
    End Function

    Public Function loadEditCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim str As String
        Dim str1 As String
        Dim str2 As String

        Dim newEdit As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        'pull from database
        'editing header
        intPosition = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        If intPosition = 0 Then 'gm
            intCoach = TeamList.Item(League.TeamLoaded).GMID
        Else
            intCoach = TeamList.Item(League.TeamLoaded).GetCoachID(intPosition)
        End If

        'get coaches image
        sPhotoChosen = NonPlayerList.Item(intCoach).GetNonPlayerPhoto

        If fileExists(League.GetNonPlayerPhotoPath & NonPlayerList.Item(intCoach).GetNonPlayerPhoto) = True Then
            str = "disk://graphics/nonplayers/" & NonPlayerList.Item(intCoach).GetNonPlayerPhoto

            If NonPlayerList.Item(intCoach).GetNonPlayerPhoto.Substring(0, 4) = "fac/" Then
                If NonPlayerList.Item(intCoach).CoachStyle > 0 Then
                    str2 = "disk://graphics/nonplayers/clothes/" & NonPlayerList.Item(intCoach).CoachStyle & ".png"
                    newEdit.Add("clothes", NonPlayerList.Item(intCoach).CoachStyle)
                Else
                    str2 = "disk://graphics/nonplayers/clothes/1.png"
                    newEdit.Add("clothes", 1)
                End If
            Else
                str2 = ""
                newEdit.Add("clothes", 0)
            End If
        Else
            str = "disk://graphics/nonplayers/default.png"
            str2 = ""
        End If

        str1 = "<div class='ui three column grid'>" 'main div
        str1 &= "<div class='ui column' style='width:20%'>" 'column
        str1 &= "<div class='image' style='max-width:150px; max-height:135px;'>"
        str1 &= "<div class='parent'>"
        str1 &= "<div class='imgPhoto' id='imgeditpic'>"
        str1 = str1 & "<image src='" & str & "'>"
        str1 &= "</div>"
        str1 &= "<div class='imgClothes' id='imgeditclothes'>"
        str1 = str1 & "<image src='" & str2 & "'>"
        str1 &= "</div>"
        str1 &= "</div>"
        str1 &= "</div>"
        str1 &= "</div>"
        str1 &= "<div class='ui column' style='width:40%'>"
        str1 &= "<br>"
        str1 &= "<button type='button' class='ui labeled icon fluid on-page button' id='btnchangephoto'>"
        str1 &= "<i class='portrait icon'></i>"
        str1 &= "Change Picture"
        str1 &= "</button>"

        str1 &= "<br><br>"
        str1 &= "<div class='field'>"
        str1 &= "<div class='ui left labeled input'><div class='ui basic label'>Clothing Style</div>"
        str1 &= "<div class='ui selection dropdown' id='styleselect'>"
        str1 &= "<input type='hidden' name='selectedstyle'>"
        str1 &= "<i class='dropdown icon'></i>"
        str1 &= "<div class='default text'>Select Clothing Style</div>"
        str1 &= "<div id='ddselectstyle' class='menu'>"

        If NonPlayerList.Item(intCoach).Gender = 0 Then 'male
            For i As Integer = 1 To ClothesEnd_M
                str1 &= "<div class='item' data-value='" & i & "'>" & i & "</div>"
            Next
        Else 'female
            For i As Integer = 1 To ClothesEnd_F
                str1 &= "<div class='item' data-value='" & i & "'>" & i & "</div>"
            Next
        End If

        str1 &= "</div>"
        str1 &= "</div>"
        str1 &= "</div>"
        str1 &= "</div>"
        str1 &= "</div>"

        str1 &= "<div class='ui column' style='width:40%'>"
        str1 &= "<div class='ui left labeled input'><div class='ui basic label'>First Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(NonPlayerList.Item(intCoach).GetFirstName) & "' id='txteditfirstname'></div><br /><br />"
        str1 &= "<div class='ui left labeled input'><div class='ui basic label'>Last Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(NonPlayerList.Item(intCoach).GetLastName) & "' id='txteditlastname'></div><br /><br />"
        str1 &= "<div class='ui left labeled input'><div class='ui basic label'>Age</div><input type='text' value='" & NonPlayerList.Item(intCoach).Age & "' id='txteditage'></div>"
        str1 &= "</div>"

        str1 &= "</div>"

        webui.html("#editactions", str1 & "", False)

        Return newEdit
    End Function

    Public Function loadChangePhoto(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim filepath As String = ""

        webui.runOnUIThread(
        Sub()

            Dim dir As New OpenFileDialog

            dir.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\nonplayers\fac\"
            dir.Title = "Available Photos"
            dir.Filter = "DDS:PB 2022 Photo Files|*.png; *.jpg; *.gif"
            If dir.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                filepath = dir.SafeFileName
                sPhotoChosen = filepath
                webui.html("#imgeditpic", "<img src=disk://graphics/nonplayers/fac/" & filepath & ">", False)
            End If

        End Sub)

        Return Nothing
    End Function

    Public Function loadClothes(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim str As String

        str = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)) & ".png"

        webui.html("#imgeditclothes", "<img src=disk://graphics/nonplayers/clothes/" & str & ">", False)

        Return Nothing
    End Function

    Public Function loadAcceptEditCoach(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim str As String
        Dim str2 As String
        Dim str3 As String
        Dim iStyle As Integer
        Dim iAge As Integer

        str = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        str2 = HelperLib.getValueFromJSDataObject(jsonObj, "s2", Nothing)
        str3 = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        If Not HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing) = Nothing Then iStyle = HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing)

        With NonPlayerList.Item(intCoach)
            .SetFirstName(str)
            .SetLastName(str2)
            If Integer.TryParse(str3, iAge) Then .Age = iAge
            .SetNonPlayerPhoto(sPhotoChosen)
            .CoachStyle = iStyle
        End With

        webui.GoToPage("staff.html", True)

        Return Nothing
    End Function

End Class
