' Builds the player card for the player chosen by g_SelectedPID. Part of the result is HTML
' written straight into the page through g_webUI.html: the ratings grid, player type badges,
' contract list, career bests and personality header. The rest is a dictionary of colors, rating
' values, shot preferences, traits and per-season rating series, which is returned to the caller.
' The steps must run in order, because the team colors are worked out first and later HTML reuses
' sColor and sColor6. Those color values are not declared in this method, so they keep their
' values after each call. Option Strict Off matters here: the function declares no return type,
' and it compares Object dictionary values late-bound.
Option Strict Off
Option Explicit On

Imports ElectricUI

Partial Public Class playercard
    Implements ElectricUI.IPageModal


    ''' <summary>
    ''' Under Option Strict Off a function with no As clause returns Object; the value handed back
    ''' is always the model dictionary. PlayerList must contain g_SelectedPID, or the lookup below
    ''' fails before anything is written to the page.
    ''' </summary>
    Public Function ShowPlayerCardItems()
        ' Keys are added with Add, which throws on a duplicate key, so each key may be added only
        ' once per call.
        Dim model As New Dictionary(Of String, Object)
        Dim tempcr As Integer
        Dim tempstr As String
        ' Indices 0 to 5 exist, but only 1 to 5 are filled, matching the contract year numbers
        ' passed to GetContractYear.
        Dim contracts(5) As String
        Dim pyr As Integer
        Dim lastcr As Integer

        Dim userteam As Integer

        Dim tempbirdyears As String
        Dim tempextend As String
        Dim temprookie As String

        Dim s As Integer
        Dim p As Integer

        Dim tempplayerstats As Integer
        ' Slots 1 to 30 hold one season each, with its rating values in the matching column of
        ' statcount. Slot 0 is never written and stays 0, which the current-season check near the
        ' end relies on.
        Dim seasoncount(30) As Integer
        Dim statcount(8, 30) As Integer

        Dim datalist As New List(Of Dictionary(Of String, Object))
        Dim datadetails As Dictionary(Of String, Object)
        Dim count As Integer
        Dim nametest As Boolean
        Dim uniqueid As String

        ' Sized later with ReDim, once the number of seasons is known.
        Dim stattype0() As Integer
        Dim stattype1() As Integer
        Dim stattype2() As Integer
        Dim stattype3() As Integer
        Dim stattype4() As Integer
        Dim stattype5() As Integer
        Dim stattype6() As Integer
        Dim stattype7() As Integer
        Dim stattype8() As Integer

        Dim p1 As clsPlayer

        ' The card-order flag is passed to the page as the text Y or N rather than as a Boolean.
        If UseCardOrder Then
            model.Add("cardorder", "Y")
        Else
            model.Add("cardorder", "N")
        End If

        model.Add("ratingmode", League.RatingMode)

        p1 = PlayerList.Item(g_SelectedPID)

        ' Get Color Code
        If p1.TeamID <= 32 And p1.Inactive = True Then
            userteam = TeamList.Item(p1.TeamID).AffilID
        Else
            userteam = p1.TeamID
        End If

        ' A userteam of zero or less has no team entry to read, so it falls back to black with a
        ' white secondary color.
        If userteam > 0 Then
            ' PrimeColor and SecondColor are stored as OLE color integers. FromOle turns them into
            ' a Color, and ToHtml turns that into page markup.
            sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(userteam).PrimeColor))
            sColor6 = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(userteam).SecondColor))
        Else
            sColor = "#000000"
            sColor6 = "#FFFFFF"
        End If

        ' Only a primary that comes back as the name Black resets both colors to the black and
        ' white default. A primary given as #000000 keeps its team secondary color.
        If sColor = "Black" Then
            sColor = "#000000"
            sColor6 = "#FFFFFF"
        End If

        ' A black secondary in either form is replaced with mid gray #999999, so the secondary
        ' color that is stored is never black.
        If sColor6 = "#000000" Or sColor6 = "Black" Then
            sColor6 = "#999999"
        End If

        model.Add("color", sColor)

        ' Four lighter shades of the primary color, at increasing fractions, are published to the
        ' page as color2 to color5.
        sColor2 = LightenColor(sColor, 0.1)
        sColor3 = LightenColor(sColor, 0.3)
        sColor4 = LightenColor(sColor, 0.5)
        sColor5 = LightenColor(sColor, 0.7)

        model.Add("color2", sColor2)
        model.Add("color3", sColor3)
        model.Add("color4", sColor4)
        model.Add("color5", sColor5)
        model.Add("color6", sColor6)

        ' Builds five rows, each with three labelled values followed by a grid of three progress
        ' bars. Each bar id is progress plus one of the model keys added later (fgi, fgj, ft, scr
        ' and so on), which pairs each bar with its value by name.
        tempstr = "<div class='ui three small statistics'>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Inside Shooting"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        ' Values are appended with &= rather than +=. Under Option Strict Off, + between a String
        ' and a number can try numeric addition, while & always concatenates.
        tempstr &= DisplayFGRating(p1.PlayerID, "I")
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Outside Shooting"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= DisplayFGRating(p1.PlayerID, "O")
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Free Throws"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        ' All the rating getters here are called with the same argument 3, and the model section
        ' below repeats the same calls, so the text and the bar values come from identical inputs.
        tempstr &= p1.GetFT(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div>"

        tempstr += "<div class='ui three column grid'>"
        tempstr += "<div class='ui column' style='margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressfgi' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressfgj' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressft' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div><br>"

        tempstr += "<div class='ui three small statistics'>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Scoring"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetScoring(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4; color:#F3F4F4'>"
        tempstr += "Passing"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetPassing(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Ball Handling"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetHandling(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div>"

        tempstr += "<div class='ui three column grid'>"
        tempstr += "<div class='ui column' style='margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressscr' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progresspas' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progresshdl' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div><br>"

        tempstr += "<div class='ui three small statistics'>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Off. Rebounding"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetOReb(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Def. Rebounding"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetDReb(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Drawing Fouls"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetDrawFoul(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div>"

        tempstr += "<div class='ui three column grid'>"
        tempstr += "<div class='ui column' style='margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressorb' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressdrb' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressdrfl' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div><br>"

        tempstr += "<div class='ui three small statistics'>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Defensive Ability"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetDefender(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Shot Blocking"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetBlock(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Stealing"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetSteal(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div>"

        tempstr += "<div class='ui three column grid'>"
        tempstr += "<div class='ui column' style='margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressdef' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressblk' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressstl' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div><br>"

        tempstr += "<div class='ui three small statistics'>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Discipline"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetDiscipline(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Court IQ"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        tempstr &= p1.GetBballIQ(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='statistic'>"
        tempstr += "<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>"
        tempstr += "Endurance"
        tempstr += "</div>"
        tempstr += "<div class='value' style='display:flex; align-items:left; margin-top:5px; color:#F3F4F4'>"
        ' In rating mode 1, endurance is shown as Int((Endurance - 80) / 2), and negative results
        ' are raised to 1. For example, 95 gives Int(7.5) = 7, and 70 gives -5, which becomes 1.
        If League.RatingMode = 1 Then
            tempcr = Int((p1.Endurance - 80) / 2)
            If tempcr < 0 Then tempcr = 1
            tempstr &= tempcr
        Else
            tempstr &= p1.Endurance
        End If

        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div>"

        tempstr += "<div class='ui three column grid'>"
        tempstr += "<div class='ui column' style='margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressdi' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressiq' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='ui column' style='margin-left:-10px; margin-top:-7px'>"
        tempstr += "<div class='ui small indicating progress' id='progressen' style='background-color:#232525'>"
        tempstr += "<div class='bar'></div>"
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "</div>"

        ' Appending an empty string forces the argument to a String before it reaches the page.
        g_webUI.html("#ratingsarea", tempstr & "")

        ' In rating mode 1 every value is multiplied by 10 for the model, so a displayed 7 becomes
        ' 70. Endurance goes through the same clamped conversion first. In other modes the raw
        ' values are stored unchanged.
        If League.RatingMode = 1 Then
            model.Add("fgi", (DisplayFGRating(p1.PlayerID, "I")) * 10)
            model.Add("fgj", (DisplayFGRating(p1.PlayerID, "O")) * 10)
            model.Add("ft", p1.GetFT(3) * 10)
            model.Add("scr", p1.GetScoring(3) * 10)
            model.Add("pas", p1.GetPassing(3) * 10)
            model.Add("hdl", p1.GetHandling(3) * 10)
            model.Add("orb", p1.GetOReb(3) * 10)
            model.Add("drb", p1.GetDReb(3) * 10)
            model.Add("def", p1.GetDefender(3) * 10)
            model.Add("blk", p1.GetBlock(3) * 10)
            model.Add("stl", p1.GetSteal(3) * 10)
            model.Add("drfl", p1.GetDrawFoul(3) * 10)
            model.Add("di", p1.GetDiscipline(3) * 10)
            model.Add("iq", p1.GetBballIQ(3) * 10)
            tempcr = Int((p1.Endurance - 80) / 2)
            If tempcr < 0 Then tempcr = 1
            model.Add("en", tempcr * 10)
        Else
            model.Add("fgi", DisplayFGRating(p1.PlayerID, "I"))
            model.Add("fgj", DisplayFGRating(p1.PlayerID, "O"))
            model.Add("ft", p1.GetFT(3))
            model.Add("scr", p1.GetScoring(3))
            model.Add("pas", p1.GetPassing(3))
            model.Add("hdl", p1.GetHandling(3))
            model.Add("orb", p1.GetOReb(3))
            model.Add("drb", p1.GetDReb(3))
            model.Add("def", p1.GetDefender(3))
            model.Add("blk", p1.GetBlock(3))
            model.Add("stl", p1.GetSteal(3))
            model.Add("drfl", p1.GetDrawFoul(3))
            model.Add("di", p1.GetDiscipline(3))
            model.Add("iq", p1.GetBballIQ(3))
            model.Add("en", p1.Endurance)
        End If

        ' The player type badges are drawn with the secondary color chosen above.
        g_webUI.html("#playertypes", GetTypeCode(p1.PlayerID, "playercard", sColor6) & "")

        ' Player Contract
        For pyr = 1 To 5
            If p1.GetContractYear(pyr) > 0 Then
                ' Remaining contract years mean a normal contract. With none left, a positive
                ' amount is labelled as an RFA tender if IsRFA is set, and as a cap hold
                ' otherwise. For example, 12500000 formats as $12,500,000.
                If p1.ContractYearsLeft > 0 Then
                    'Normal Contract
                    contracts(pyr) = "$" & Format(p1.GetContractYear(pyr), "0,000")
                    ' The option marker comes from GetOptionType(1) for every year, so each listed
                    ' year gets the same suffix (p, t or x) or none.
                    If p1.GetOptionType(1) = 1 Then
                        contracts(pyr) = contracts(pyr) & " (p)"
                    ElseIf p1.GetOptionType(1) = 2 Then
                        contracts(pyr) = contracts(pyr) & " (t)"
                    ElseIf p1.GetOptionType(1) = 3 Then
                        contracts(pyr) = contracts(pyr) & " (x)"
                    End If
                ElseIf p1.IsRFA = True Then
                    contracts(pyr) = "$" & Format(p1.GetContractYear(pyr), "0,000") & " [RFA tender]"
                Else
                    contracts(pyr) = "$" & Format(p1.GetContractYear(pyr), "0,000") & " [BRFA cap hold]"
                End If
            Else
                contracts(pyr) = "N/A"
            End If
        Next pyr

        ' Bird Years
        If League.FinanceModel = 0 And p1.TeamID <= 32 Then
            tempbirdyears = p1.BirdYears
        Else
            tempbirdyears = "N/A"
        End If

        ' Extension Eligibility
        If p1.CanBeExtended = True Then
            tempextend = "YES"
        Else
            tempextend = "NO"
        End If

        ' Rookie Options Eligibility
        If p1.RookieOptionAvailable = True And p1.RookieOptionTaken = False Then
            temprookie = "YES"
        Else
            temprookie = "NO"
        End If

        'string table
        tempstr = "<div class='ui inverted list'>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='money check alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>" & League.SeasonID & "-" & League.SeasonID + 1 & " : </b>" & contracts(1)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='money check alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>" & League.SeasonID + 1 & "-" & League.SeasonID + 2 & " : </b>" & contracts(2)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='money check alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>" & League.SeasonID + 2 & "-" & League.SeasonID + 3 & " : </b>" & contracts(3)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='money check alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>" & League.SeasonID + 3 & "-" & League.SeasonID + 4 & " : </b>" & contracts(4)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='money check alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>" & League.SeasonID + 4 & "-" & League.SeasonID + 5 & " : </b>" & contracts(5)
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='feather alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>Bird Years : </b>" & tempbirdyears
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='external alternate inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>Extension Eligible : </b>" & tempextend
        tempstr += "</div>"
        tempstr += "</div>"
        tempstr += "<div class='item'>"
        tempstr += "<i class='thumbs up inverted icon'></i>"
        tempstr += "<div class='content'>"
        tempstr += "<b>Option Eligible : </b>" & temprookie
        tempstr += "</div>"
        tempstr += "</div>"

        ' The promise row is added only when a user is loaded, that user's team matches the
        ' player's team, and that team is above zero.
        If UserLoaded > 0 Then
            If NonPlayerList.Item(UserLoaded).TeamID = p1.TeamID And p1.TeamID > 0 Then
                tempstr += "<div class='item'>"
                tempstr += "<i class='comment dots inverted icon'></i>"
                tempstr += "<div class='content'>"
                ' ContractPitch values 1 to 6 map to named promises and zero or less shows N/A.
                ' Any value above 6 leaves the item with its label missing and empty content.
                If p1.ContractPitch > 0 Then
                    If p1.ContractPitch = 1 Then
                        tempstr += "<b>Promise Made : </b>The Man"
                    ElseIf p1.ContractPitch = 2 Then
                        tempstr += "<b>Promise Made : </b>Big Three"
                    ElseIf p1.ContractPitch = 3 Then
                        tempstr += "<b>Promise Made : </b>Be A Contender"
                    ElseIf p1.ContractPitch = 4 Then
                        tempstr += "<b>Promise Made : </b>On The Floor"
                    ElseIf p1.ContractPitch = 5 Then
                        tempstr += "<b>Promise Made : </b>Play With Friends"
                    ElseIf p1.ContractPitch = 6 Then
                        tempstr += "<b>Promise Made : </b>Building Block"
                    End If
                Else
                    tempstr += "<b>Promise Made : </b>N/A"
                End If
                tempstr += "</div>"
                tempstr += "</div>"
            End If
        End If

        ' Closes the list opened at the start of this fragment before it is written into the
        ' contract area.
        tempstr += "</div>"
        g_webUI.html("#contractinfo", tempstr & "")

        ' All Star
        uniqueid = p1.GetUniqueID

        count = 0
        datalist = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & Replace(uniqueid, "'", "''") & "' ORDER BY Season Desc")

        For Each datadetails In datalist
            nametest = True
            ' A row counts only if its stored PlayerName equals the player's current first and
            ' last name, and its award is a Starter or Reserve selection. For example, two
            ' matching selections plus one row under another name give a count of 2.
            If datadetails("PlayerName") <> (p1.GetFirstName & " " & p1.GetLastName) Then nametest = False
            If nametest = True Then
                If datadetails("AwardName") = "All-Star Game Starter" Or datadetails("AwardName") = "All-Star Game Reserve" Then
                    count = count + 1
                End If
            End If
        Next

        ' A two-column career block: single-game highs and double and triple doubles on the left,
        ' and honors including the All-Star count just computed on the right.
        tempstr = "<div class='ui two column grid'>"

        'left column
        tempstr += "<div class='ui column'>"

        tempstr += "<div class='ui bulleted list'>"
        tempstr += "<div class='item'>" & "<b>Points : </b>" & p1.HighPoints & "</div>"
        tempstr += "<div class='item'>" & "<b>Assists : </b>" & p1.HighAssists & "</div>"
        tempstr += "<div class='item'>" & "<b>Rebounds : </b>" & p1.HighRebounds & "</div>"
        tempstr += "<div class='item'>" & "<b>Blocks : </b>" & p1.HighBlocks & "</div>"
        tempstr += "<div class='item'>" & "<b>Steals : </b>" & p1.HighSteals & "</div>"
        tempstr += "<div class='item'>" & "<b>Double Doubles : </b>" & p1.DoubleDoubles & "</div>"
        tempstr += "<div class='item'>" & "<b>Triple Doubles : </b>" & p1.TripleDoubles & "</div>"
        tempstr += "</div>"

        tempstr += "</div>"

        'right column
        tempstr += "<div class='ui column'>"

        tempstr += "<div class='ui bulleted list'>"
        tempstr += "<div class='item'>" & "<b>All Star Games : </b>" & count & "</div>"
        tempstr += "<div class='item'>" & "<b>Titles Won : </b>" & p1.TitlesWon & "</div>"
        tempstr += "<div class='item'>" & "<b>Player of the Game : </b>" & p1.PlayerOfGame & "</div>"
        tempstr += "<div class='item'>" & "<b>Player of the Week : </b>" & p1.PlayerOfWeek & "</div>"
        tempstr += "<div class='item'>" & "<b>Player of the Month : </b>" & p1.PlayerOfMonth & "</div>"
        tempstr += "<div class='item'>" & "<b>Rookie of the Month : </b>" & p1.RookieOfMonth & "</div>"
        tempstr += "</div>"

        tempstr += "</div>"

        tempstr += "</div>"

        g_webUI.html("#careerbests", tempstr & "")

        ' Shot location shares and play-type preferences are all read with the same argument 1 and
        ' passed to the page unchanged.
        model.Add("frpost", p1.GetLocPaint(1))
        model.Add("frmidrange", p1.GetLocMidrange(1))
        model.Add("frcorner", p1.GetLocCorner(1))
        model.Add("fratb", p1.GetLocATB(1))
        model.Add("badrivekick", p1.GetPrefDriveKick(1))
        model.Add("badriveshot", p1.GetPrefDriveShot(1))
        model.Add("bacs", p1.GetPrefCS(1))
        model.Add("bapullup", p1.GetPrefPullUp(1))
        model.Add("bapostup", p1.GetPrefPostUp(1))
        model.Add("bapass", p1.GetPrefPass(1))

        ' Attitudes
        model.Add("attC", p1.AttitudeC)
        model.Add("attT", p1.AttitudeT)
        model.Add("attO", p1.AttitudeO)

        ' Personality Traits
        model.Add("personality1", p1.Loyalty)
        model.Add("personality2", p1.Motivation)
        model.Add("personality3", p1.Consistency)
        model.Add("personality4", p1.Greed)
        model.Add("personality5", p1.PlayForWinner)
        model.Add("personality6", p1.Durability)
        model.Add("personality7", p1.WorkEthic)
        model.Add("personality8", p1.PlayingTime)

        ' The personality header uses the team primary color as its background, followed by the
        ' markup from ShowDestiny for the player's Destiny value.
        tempstr = "<div class='ui horizontal big label' style='background-color:" & sColor & "; color:white'>Personality Type : </div>"
        tempstr += ShowDestiny(p1.Destiny)
        g_webUI.html("#personalitytraits", tempstr & "")

        ' clear arrays
        For p = 1 To 30
            seasoncount(p) = 0
            For s = 1 To 8
                statcount(s, p) = 0
            Next s
        Next p

        tempplayerstats = 0
        ' Rows are read in ascending SeasonID order, so the slots fill in time order and the last
        ' filled slot holds the latest stored season.
        datalist = g_gameDB.loadDataListSQL("SELECT * FROM Ratings WHERE PlayerID = '" & Replace(p1.GetUniqueID, "'", "''") & "' ORDER BY SeasonID")

        ' Each stored season takes the next slot, with its eight rating columns placed in
        ' statcount rows 1 to 8 in a fixed order.
        If datalist.Count > 0 Then
            For Each datadetails In datalist
                tempplayerstats = tempplayerstats + 1
                seasoncount(tempplayerstats) = datadetails("SeasonID")
                statcount(1, tempplayerstats) = datadetails("Scoring")
                statcount(2, tempplayerstats) = datadetails("Passing")
                statcount(3, tempplayerstats) = datadetails("Handling")
                statcount(4, tempplayerstats) = datadetails("OReb")
                statcount(5, tempplayerstats) = datadetails("DReb")
                statcount(6, tempplayerstats) = datadetails("Block")
                statcount(7, tempplayerstats) = datadetails("Steal")
                statcount(8, tempplayerstats) = datadetails("Defender")
            Next
        End If

        ' Adds the current season from the live getters if the latest stored season is not the
        ' current one. For example, stored seasons 3 and 4 with SeasonID 5 give a third slot for
        ' season 5. With no stored rows, the count is 0, seasoncount(0) is 0, and the current
        ' season lands in slot 1.
        If seasoncount(tempplayerstats) <> League.SeasonID Then
            tempplayerstats = tempplayerstats + 1
            seasoncount(tempplayerstats) = League.SeasonID
            statcount(1, tempplayerstats) = p1.GetScoring(3)
            statcount(2, tempplayerstats) = p1.GetPassing(3)
            statcount(3, tempplayerstats) = p1.GetHandling(3)
            statcount(4, tempplayerstats) = p1.GetOReb(3)
            statcount(5, tempplayerstats) = p1.GetDReb(3)
            statcount(6, tempplayerstats) = p1.GetBlock(3)
            statcount(7, tempplayerstats) = p1.GetSteal(3)
            statcount(8, tempplayerstats) = p1.GetDefender(3)
        End If

        ' ReDim with upper bound n gives n + 1 elements, and index 0 stays 0. With three seasons,
        ' each array is {0, first, second, third}, so the page receives a leading zero in every
        ' series.
        ReDim stattype0(tempplayerstats), stattype1(tempplayerstats), stattype2(tempplayerstats), stattype3(tempplayerstats), stattype4(tempplayerstats), stattype5(tempplayerstats), stattype6(tempplayerstats), stattype7(tempplayerstats), stattype8(tempplayerstats)

        ' Copies slots 1 to n from the fixed tables into the sized arrays, one array per rating
        ' plus one for the season ids.
        lastcr = tempplayerstats
        For p = 1 To lastcr
            stattype0(p) = seasoncount(p)
            stattype1(p) = statcount(1, p)
            stattype2(p) = statcount(2, p)
            stattype3(p) = statcount(3, p)
            stattype4(p) = statcount(4, p)
            stattype5(p) = statcount(5, p)
            stattype6(p) = statcount(6, p)
            stattype7(p) = statcount(7, p)
            stattype8(p) = statcount(8, p)
        Next p

        ' seasons
        model.Add("xlabels", stattype0)
        model.Add("xscr", stattype1)
        model.Add("xpas", stattype2)
        model.Add("xhdl", stattype3)
        model.Add("xorb", stattype4)
        model.Add("xdrb", stattype5)
        model.Add("xblk", stattype6)
        model.Add("xstl", stattype7)
        model.Add("xdef", stattype8)

        ' Clears only this local reference; the player remains in PlayerList.
        p1 = Nothing

        ' The HTML fragments are already on the page at this point; the dictionary carries
        ' everything the page still has to bind.
        Return (model)
    End Function

End Class
