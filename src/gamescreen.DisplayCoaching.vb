' Builds the coaching view for one side: it reads which side to show from the incoming JSON,
' refreshes that side's logos on the page, then returns the header and body of a player table as
' one HTML string. Each of up to twelve roster slots becomes a row that mixes game stats from
' mStats, current energy from mPlayers, and ratings taken either from mPlayers or from PlayerList,
' depending on GamePlayType. The shooter at the line is greyed out, using the shared possession
' state in mPossession, mWorking and mInGame. UpdateCoachHeading runs before the rows are built,
' and UpdateOnFloor runs after the body is closed and before the string is returned.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    '*********************************************************************************
    'declare MAJOR class variables here (not a lot of help if these get messed up)

#Region "Coaching Development Screen"


    ''' <summary>
    ''' Returns only the thead and tbody markup, with no enclosing table tag, so whatever receives
    ''' it must place it inside a table. The side number read from jsonObj is the first index into
    ''' mPlayers, mStats, mTeam and mInGame for the whole method.
    ''' </summary>
    Public Function loadDisplayCoaching(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim stbHTML As New System.Text.StringBuilder

        Dim iSide1 As Integer
        ' The key "stratdisplayteam" selects the side, and Nothing is passed as the fallback
        ' argument to the helper.
        iSide1 = HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam", Nothing)

        ' Logo updates are pushed to the page before any row is built, so the heading changes even
        ' though the table HTML is only returned to the caller.
        UpdateCoachHeading(iSide1)

        ' The header declares 35 columns, with pid and outofgame first. Every row appended below
        ' emits its cells in exactly this order, so adding or moving a column means editing this
        ' header and all four row builders together.
        stbHTML.Append("<thead><tr>" &
                        "<th>pid</th><th>outofgame</th><th>NO</th><th>POS</th><th>PLAYER</th><th>ENERGY</th><th>MIN</th>" &
                        "<th>PTS</th><th>FG</th><th>FG%</th><th>FT</th><th>FT%</th><th>3P</th><th>3P%</th>" &
                        "<th>A</th><th>OR</th><th>DR</th><th>ST</th><th>BK</th><th>TO</th><th>PF</th>" &
                        "<th>FGI</th><th>FGJ</th><th>FTS</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DRFL</th><th>DI</th><th>IQ</th>" &
                      "</tr></thead>")

        'begin tabel body
        stbHTML.Append("<tbody>")

        'display player stats
        For i = 1 To 12
            ' Roster slots run from 1 to 12. A slot whose PlayerID is zero or negative produces no
            ' row at all, so empty slots simply shorten the table.
            With mPlayers(iSide1, i)
                If mPlayers(iSide1, i).PlayerID > 0 Then
                    Dim sFG As String
                    Dim sFT As String
                    Dim s3P As String
                    Dim iEnRate As Integer
                    Dim strColor As String
                    Dim strBar As String

                    'check for foul shots
                    Dim bPlayerInGame As Boolean
                    ' bPlayerInGame ends up False only when foul shots remain, this side has
                    ' possession, and this slot's player is the one recorded as holding the ball
                    ' in mInGame. That player's row is then drawn in grey; every other case draws
                    ' a normal row.
                    If mPossession.FoulShotsLeft > 0 Then
                        If mWorking.Possession = iSide1 Then
                            If mInGame(iSide1, mWorking.PlayerWithBall).PlayerID = mPlayers(iSide1, i).PlayerID Then
                                bPlayerInGame = False
                            Else
                                bPlayerInGame = True
                            End If
                        Else
                            bPlayerInGame = True
                        End If
                    Else
                        bPlayerInGame = True
                    End If

                    'create calculcations for printing
                    If mStats(iSide1, i).FGA = 0 Then
                        sFG = "-"
                    Else
                        sFG = Format(mStats(iSide1, i).FGM / mStats(iSide1, i).FGA, ".000")
                    End If
                    If mStats(iSide1, i).FTA = 0 Then
                        sFT = "-"
                    Else
                        sFT = Format(mStats(iSide1, i).FTM / mStats(iSide1, i).FTA, ".000")
                    End If
                    If mStats(iSide1, i).FGA3 = 0 Then
                        s3P = "-"
                    Else
                        s3P = Format(mStats(iSide1, i).FGM3 / mStats(iSide1, i).FGA3, ".000")
                    End If

                    'Energy
                    iEnRate = Int(mPlayers(iSide1, i).Rating_CurrentEnergy)
                    ' Energy is truncated with Int and then passed through AdjustEN. The adjusted
                    ' value both picks the bar colour and sets the bar width.
                    iEnRate = AdjustEN(iEnRate)
                    ' The colour bands are 99 and up, 90 to 98, 70 to 89, 50 to 69, 30 to 49, and
                    ' below 30. For example, an adjusted 72 falls in the 70 to 89 band and gets
                    ' #B4D95D.
                    If iEnRate >= 99 Then
                        strColor = "#21BA45" 'green
                    ElseIf iEnRate >= 90 Then
                        strColor = "#66DA81"  'green
                    ElseIf iEnRate >= 70 Then
                        strColor = "#B4D95D" 'yellow
                    ElseIf iEnRate >= 50 Then
                        strColor = "#DDC928" 'orange
                    ElseIf iEnRate >= 30 Then
                        strColor = "#EFBC72" 'orange
                    Else
                        strColor = "#D95E5E" 'red - low energy
                    End If
                    strBar = "<div class='meter'>"
                    ' The span's width is the adjusted energy as a percentage, so 72 fills 72% of
                    ' the meter. The same number is written as the cell's data-order attribute in
                    ' every row builder.
                    strBar += "<span style='background-color: " & strColor & "; width: " & iEnRate & "%'></span>"
                    strBar += "</div>"

                    ' When GamePlayType is 0 or 100, the ratings come from the in-game mPlayers
                    ' record and the two shooting indexes are computed here. In any other play
                    ' type, the ratings come from the PlayerList entry for the same PlayerID
                    ' through its getter methods and DisplayFGRating.
                    If GamePlayType = 0 Or GamePlayType = 100 Then
                        'calculate Inside and Outside indexes for this team 
                        Dim iFGI As Integer, iFGJ As Integer
                        Dim lRate As Double
                        With mPlayers(iSide1, i)
                            ' The inside index blends 70% of Rating_FGD with 30% of Rating_FGI,
                            ' caps the blend at 70, and rescales it to 100. For example, FGD 60
                            ' and FGI 80 give 42 + 24 = 66, and Int(66 / 70 * 100) = 94. Any blend
                            ' of 70 or more gives 100.
                            lRate = (.Rating_FGD * 0.7) + (.Rating_FGI * 0.3)
                            If lRate > 70 Then lRate = 70

                            'convert to 100 scale and save
                            iFGI = Int(lRate / 70 * 100)

                            ' The outside index weights Rating_FGJ at 0.55, Rating_3COR at 0.18
                            ' and Rating_3ATB at 0.27, which sum to 1. The blend is capped at 50
                            ' and rescaled to 100. For example, 40, 50 and 30 give 22 + 9 + 8.1 =
                            ' 39.1, and Int(39.1 / 50 * 100) = 78.
                            lRate = (.Rating_FGJ * 0.55) + (.Rating_3COR * 0.18) + (.Rating_3ATB * 0.27)
                            If lRate > 50 Then lRate = 50

                            'convert to 100 scale and save
                            iFGJ = Int(lRate / 50 * 100)

                            'setup current coaching info here
                            If bPlayerInGame = False Then
                                ' This is the greyed row for the shooter and is identical to the
                                ' normal row apart from the tr style. The MIN cell rounds seconds
                                ' up to whole minutes: 61 seconds gives Int(120 / 60) = 2, 60
                                ' seconds gives 1, and 0 gives 0. The POS cell carries the numeric
                                ' position in data-sort while showing the ConvertPosition text.
                                stbHTML.Append("<tr style='color:#999999'>" &
                                               "<td>" & CStr(.PlayerID) & "</td>" &
                                               "<td>" & mPlayers(iSide1, i).IsOutOfGame & "</td>" &
                                               "<td>" & .JerseyNumber & "</td>" &
                                               "<td data-sort=" & CStr(.Position) & ">" & ConvertPosition(.Position) & "</td>" &
                                               "<td>" & .FirstName & " " & .LastName & "</td>" &
                                               "<td data-order=" & iEnRate & ">" & strBar & "</td>" &
                                               "<td>" & Int((mStats(iSide1, i).SecondsPlayed + 59) / 60) & "</td>" &
                                               "<td>" & mStats(iSide1, i).Points & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM & "/" & mStats(iSide1, i).FGA & "</td>" &
                                               "<td>" & sFG & "</td>" &
                                               "<td>" & mStats(iSide1, i).FTM & "/" & mStats(iSide1, i).FTA & "</td>" &
                                               "<td>" & sFT & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM3 & "/" & mStats(iSide1, i).FGA3 & "</td>" &
                                               "<td>" & s3P & "</td>" &
                                               "<td>" & mStats(iSide1, i).Assists & "</td>" &
                                               "<td>" & mStats(iSide1, i).ORebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).DRebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).Steals & "</td>" &
                                               "<td>" & mStats(iSide1, i).Blocks & "</td>" &
                                               "<td>" & mStats(iSide1, i).Turnovers & "</td>" &
                                               "<td>" & mStats(iSide1, i).Fouls & "</td>" &
                                               "<td>" & iFGI & "</td>" &
                                               "<td>" & iFGJ & "</td>" &
                                               "<td>" & .Rating_FT & "</td>" &
                                               "<td>" & .Rating_Scoring & "</td>" &
                                               "<td>" & .Rating_Passing & "</td>" &
                                               "<td>" & .Rating_Handling & "</td>" &
                                               "<td>" & .Rating_OReb & "</td>" &
                                               "<td>" & .Rating_DReb & "</td>" &
                                               "<td>" & .Rating_Defender & "</td>" &
                                               "<td>" & .Rating_Block & "</td>" &
                                               "<td>" & .Rating_Steal & "</td>" &
                                               "<td>" & .Rating_DrawFoul & "</td>" &
                                               "<td>" & .Rating_Discipline & "</td>" &
                                               "<td>" & .Rating_IQ & "</td></tr>")
                            Else
                                ' This is the normal row built from mPlayers ratings, with the
                                ' same 35 cells in the same order as the greyed row above, so the
                                ' two must be changed in step.
                                stbHTML.Append("<tr>" &
                                               "<td>" & CStr(.PlayerID) & "</td>" &
                                               "<td>" & mPlayers(iSide1, i).IsOutOfGame & "</td>" &
                                               "<td>" & .JerseyNumber & "</td>" &
                                               "<td data-sort=" & CStr(.Position) & ">" & ConvertPosition(.Position) & "</td>" &
                                               "<td>" & .FirstName & " " & .LastName & "</td>" &
                                               "<td data-order=" & iEnRate & ">" & strBar & "</td>" &
                                               "<td>" & Int((mStats(iSide1, i).SecondsPlayed + 59) / 60) & "</td>" &
                                               "<td>" & mStats(iSide1, i).Points & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM & "/" & mStats(iSide1, i).FGA & "</td>" &
                                               "<td>" & sFG & "</td>" &
                                               "<td>" & mStats(iSide1, i).FTM & "/" & mStats(iSide1, i).FTA & "</td>" &
                                               "<td>" & sFT & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM3 & "/" & mStats(iSide1, i).FGA3 & "</td>" &
                                               "<td>" & s3P & "</td>" &
                                               "<td>" & mStats(iSide1, i).Assists & "</td>" &
                                               "<td>" & mStats(iSide1, i).ORebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).DRebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).Steals & "</td>" &
                                               "<td>" & mStats(iSide1, i).Blocks & "</td>" &
                                               "<td>" & mStats(iSide1, i).Turnovers & "</td>" &
                                               "<td>" & mStats(iSide1, i).Fouls & "</td>" &
                                               "<td>" & iFGI & "</td>" &
                                               "<td>" & iFGJ & "</td>" &
                                               "<td>" & .Rating_FT & "</td>" &
                                               "<td>" & .Rating_Scoring & "</td>" &
                                               "<td>" & .Rating_Passing & "</td>" &
                                               "<td>" & .Rating_Handling & "</td>" &
                                               "<td>" & .Rating_OReb & "</td>" &
                                               "<td>" & .Rating_DReb & "</td>" &
                                               "<td>" & .Rating_Defender & "</td>" &
                                               "<td>" & .Rating_Block & "</td>" &
                                               "<td>" & .Rating_Steal & "</td>" &
                                               "<td>" & .Rating_DrawFoul & "</td>" &
                                               "<td>" & .Rating_Discipline & "</td>" &
                                               "<td>" & .Rating_IQ & "</td></tr>")
                            End If

                        End With
                    Else
                        'use player list rating
                        With PlayerList(mPlayers(iSide1, i).PlayerID)
                            'setup current coaching info here
                            If bPlayerInGame = False Then
                                ' This is the greyed row for the PlayerList branch. It uses
                                ' JerseyNum and the GetFirstName and GetLastName getters, and
                                ' wraps the name in a player-link anchor that carries the
                                ' playerID. FGI and FGJ come from DisplayFGRating with "I" and
                                ' "O", and each rating getter is called with 3. Stats and energy
                                ' still come from mStats and mPlayers for this slot.
                                stbHTML.Append("<tr style='color:#999999'>" &
                                               "<td>" & CStr(.PlayerID) & "</td>" &
                                               "<td>" & mPlayers(iSide1, i).IsOutOfGame & "</td>" &
                                               "<td>" & .JerseyNum & "</td>" &
                                               "<td data-sort=" & CStr(.Position) & ">" & ConvertPosition(.Position) & "</td>" &
                                               "<td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td>" &
                                               "<td data-order=" & iEnRate & ">" & strBar & "</td>" &
                                               "<td>" & Int((mStats(iSide1, i).SecondsPlayed + 59) / 60) & "</td>" &
                                               "<td>" & mStats(iSide1, i).Points & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM & "/" & mStats(iSide1, i).FGA & "</td>" &
                                               "<td>" & sFG & "</td>" &
                                               "<td>" & mStats(iSide1, i).FTM & "/" & mStats(iSide1, i).FTA & "</td>" &
                                               "<td>" & sFT & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM3 & "/" & mStats(iSide1, i).FGA3 & "</td>" &
                                               "<td>" & s3P & "</td>" &
                                               "<td>" & mStats(iSide1, i).Assists & "</td>" &
                                               "<td>" & mStats(iSide1, i).ORebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).DRebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).Steals & "</td>" &
                                               "<td>" & mStats(iSide1, i).Blocks & "</td>" &
                                               "<td>" & mStats(iSide1, i).Turnovers & "</td>" &
                                               "<td>" & mStats(iSide1, i).Fouls & "</td>" &
                                               "<td>" & DisplayFGRating(.PlayerID, "I") & "</td>" &
                                               "<td>" & DisplayFGRating(.PlayerID, "O") & "</td>" &
                                               "<td>" & .GetFT(3) & "</td>" &
                                               "<td>" & .GetScoring(3) & "</td>" &
                                               "<td>" & .GetPassing(3) & "</td>" &
                                               "<td>" & .GetHandling(3) & "</td>" &
                                               "<td>" & .GetOReb(3) & "</td>" &
                                               "<td>" & .GetDReb(3) & "</td>" &
                                               "<td>" & .GetDefender(3) & "</td>" &
                                               "<td>" & .GetBlock(3) & "</td>" &
                                               "<td>" & .GetSteal(3) & "</td>" &
                                               "<td>" & .GetDrawFoul(3) & "</td>" &
                                               "<td>" & .GetDiscipline(3) & "</td>" &
                                               "<td>" & .GetBballIQ(3) & "</td></tr>")
                            Else
                                ' This is the normal row for the PlayerList branch and mirrors the
                                ' greyed row above cell for cell, apart from the tr style.
                                stbHTML.Append("<tr>" &
                                               "<td>" & CStr(.PlayerID) & "</td>" &
                                               "<td>" & mPlayers(iSide1, i).IsOutOfGame & "</td>" &
                                               "<td>" & .JerseyNum & "</td>" &
                                               "<td data-sort=" & CStr(.Position) & ">" & ConvertPosition(.Position) & "</td>" &
                                               "<td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td>" &
                                               "<td data-order=" & iEnRate & ">" & strBar & "</td>" &
                                               "<td>" & Int((mStats(iSide1, i).SecondsPlayed + 59) / 60) & "</td>" &
                                               "<td>" & mStats(iSide1, i).Points & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM & "/" & mStats(iSide1, i).FGA & "</td>" &
                                               "<td>" & sFG & "</td>" &
                                               "<td>" & mStats(iSide1, i).FTM & "/" & mStats(iSide1, i).FTA & "</td>" &
                                               "<td>" & sFT & "</td>" &
                                               "<td>" & mStats(iSide1, i).FGM3 & "/" & mStats(iSide1, i).FGA3 & "</td>" &
                                               "<td>" & s3P & "</td>" &
                                               "<td>" & mStats(iSide1, i).Assists & "</td>" &
                                               "<td>" & mStats(iSide1, i).ORebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).DRebs & "</td>" &
                                               "<td>" & mStats(iSide1, i).Steals & "</td>" &
                                               "<td>" & mStats(iSide1, i).Blocks & "</td>" &
                                               "<td>" & mStats(iSide1, i).Turnovers & "</td>" &
                                               "<td>" & mStats(iSide1, i).Fouls & "</td>" &
                                               "<td>" & DisplayFGRating(.PlayerID, "I") & "</td>" &
                                               "<td>" & DisplayFGRating(.PlayerID, "O") & "</td>" &
                                               "<td>" & .GetFT(3) & "</td>" &
                                               "<td>" & .GetScoring(3) & "</td>" &
                                               "<td>" & .GetPassing(3) & "</td>" &
                                               "<td>" & .GetHandling(3) & "</td>" &
                                               "<td>" & .GetOReb(3) & "</td>" &
                                               "<td>" & .GetDReb(3) & "</td>" &
                                               "<td>" & .GetDefender(3) & "</td>" &
                                               "<td>" & .GetBlock(3) & "</td>" &
                                               "<td>" & .GetSteal(3) & "</td>" &
                                               "<td>" & .GetDrawFoul(3) & "</td>" &
                                               "<td>" & .GetDiscipline(3) & "</td>" &
                                               "<td>" & .GetBballIQ(3) & "</td></tr>")
                            End If
                        End With
                    End If

                End If
            End With

        Next
        ' The body is closed before UpdateOnFloor runs, and the finished string is returned
        ' unchanged after that call.
        stbHTML.Append("</tbody>")

        'show players on floor
        UpdateOnFloor(iSide1)

        'return html data
        Return stbHTML.ToString
    End Function

    ''' <summary>
    ''' Writes the team logo for the given side into three page targets through g_webUI. The team's
    ''' PrimeColor is an OLE colour value, converted with ColorTranslator into an HTML colour
    ''' string.
    ''' </summary>
    Private Sub UpdateCoachHeading(ByVal iSide As Integer)
        'team logo
        Dim tColor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(iSide).PrimeColor))

        Dim sHTML As String
        If GamePlayType = 6 Then
            sHTML = "<image src='disk://graphics/logos/" & mTeam(iSide).LogoPath & "' height='45px' width='45px'>" _
                                & "<div class='ui big label' style='background-color:" & tColor & "; color:white;font-family: Oswald; margin-top:-15px'>" & UCase(mTeam(iSide).TeamName) & "</div>"
        Else
            sHTML = "<image src='disk://graphics/logos/" & mTeam(iSide).LogoPath & "' height='45px' width='45px'>" _
                                & "<div class='ui big label' style='background-color:" & tColor & "; color:white;font-family: Oswald; margin-top:-15px'>" & UCase(mTeam(iSide).CityName) & " " & UCase(mTeam(iSide).TeamName) & "</div>"
        End If


        sHTML = "<image src='disk://graphics/logos/" & mTeam(iSide).LogoPath & "' height='75px' width='75px'>"
        g_webUI.html("#teamlogosection", sHTML, False)

        'update second location
        sHTML = "<image src='disk://graphics/logos/" & mTeam(iSide).LogoPath & "' height='75px' width='75px'>"
        ' The same 75-pixel logo also goes into #teamlogosection2, so both targets show the side
        ' being coached.
        g_webUI.html("#teamlogosection2", sHTML, False)

        'put a faint logo on screen in back for effect
        sHTML = "<img style='position:fixed; left:1460px; top:630px; width:400px; height:400px; opacity:0.2' src=disk://graphics/logos/" & mTeam(iSide).LogoPath & ">"
        ' A 400-pixel copy of the logo, at 0.2 opacity and in a fixed position, is written into
        ' #logofiller as a faint backdrop.
        g_webUI.html("#logofiller", sHTML, False)

    End Sub

#End Region




End Class
