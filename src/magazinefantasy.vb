' Builds a magazine-style fantasy guide page from ranked player IDs in the FantasyGuide table.
' OnLoadEnd sets the window header, then fills three arrays: per-position top picks for positions
' 1–5, an overall top 50 (position 6) and sleepers (position 7). Each show handler copies one of
' these lists into CardOrder. It then looks up each listed player in PlayerList and the Players
' table and writes one row per player (photo, jersey overlay, bio, team logo,
' strengths/weaknesses) into #magdisplayarea. The handlers depend on OnLoadEnd having filled the
' arrays; until then every slot is 0 and they render nothing.
Imports ElectricUI

Public Class magazinefantasy
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' Holds PlayerIDs indexed by (position 1–5, rank 1–15); 0 marks an empty slot, and index 0 in
    ''' either dimension is never read.
    ''' </summary>
    Private iTopPicks(,) As Integer
    ''' <summary>
    ''' PlayerIDs of the overall ranking, indexed by rank 1–50; 0 means no player at that rank.
    ''' </summary>
    Private iTop50() As Integer
    ''' <summary>
    ''' PlayerIDs of the sleeper list, indexed by rank 1–10; 0 means no player at that rank.
    ''' </summary>
    Private iSleepers() As Integer
    Public Sub New()
        ' ReDim takes upper bounds, so these arrays are 6x16, 51 and 11 elements. That lets ranks
        ' be used directly as 1-based indexes.
        ReDim iTopPicks(5, 15)
        ReDim iTop50(50)
        ReDim iSleepers(10)
    End Sub
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sActiveForm = "Magazine_Fantasy"

        ' Turns on the inherited UseCardOrder setting, which goes with the CardOrder slots that
        ' each show handler refills.
        UseCardOrder = True

    End Sub
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sToday, sLeagueName As String
        Dim i, j As Integer
        Dim lstResults As New List(Of Dictionary(Of String, Object))

        sLeagueName = League.GetLeagueName(League.LeagueLoaded)
        ' Shows the league logo beside the name only when the logo file exists on disk; otherwise
        ' the center region gets the plain name.
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" + League.GetLeagueLogoPath(League.LeagueLoaded) + "> " + sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        sToday = GetToday()

        webui.setRightWindowRegion(sToday)

        ' Every slot is zeroed before reloading so that ranks absent from the table stay 0 and are
        ' skipped when rendering, even if this instance loads again.
        For i = 1 To 5
            For j = 1 To 15
                iTopPicks(i, j) = 0
            Next
        Next

        For i = 1 To 50
            iTop50(i) = 0
        Next
        For i = 1 To 10
            iSleepers(i) = 0
        Next
        For i = 1 To 5
            ' Rows are placed by their own Rank value, so the ORDER BY does not change the result.
            ' Rank must be within 1–15 to fit the array, and if two rows share a Rank, the one
            ' read last wins.
            lstResults = g_gameDB.loadDataListSQL("SELECT * FROM FantasyGuide WHERE Position = " & i & " ORDER BY Rank Desc")
            For Each dr In lstResults
                ' For example, a row with Position 2, Rank 3 and PlayerID 812 sets iTopPicks(2, 3)
                ' = 812.
                iTopPicks(i, CInt(dr("Rank"))) = CInt(dr("PlayerID"))

            Next

        Next
        ' Position 6 carries the overall top 50, whose ranks must lie in 1–50.
        lstResults = g_gameDB.loadDataListSQL("SELECT * FROM FantasyGuide WHERE Position = 6 ORDER BY Rank Desc")
        For Each dr In lstResults
            iTop50(CInt(dr("Rank"))) = CInt(dr("PlayerID"))

        Next
        ' Position 7 carries the sleepers, whose ranks must lie in 1–10.
        lstResults = g_gameDB.loadDataListSQL("SELECT * FROM FantasyGuide WHERE Position = 7 ORDER BY Rank Desc")
        For Each dr In lstResults
            iSleepers(CInt(dr("Rank"))) = CInt(dr("PlayerID"))

        Next


    End Sub
    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' Renders the top 50 list in rank order into the page's display area; the return value is
    ''' always Nothing.
    ''' </summary>
    Public Function loadShowTop50(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim sFullHTML As String
        Dim i As Integer
        Dim lstResults As New List(Of Dictionary(Of String, Object))
        ' CardOrder is cleared and then slots 1–50 are copied, zeros included, so card positions
        ' line up with ranks even where a rank is empty.
        ClearCardOrder()
        For i = 1 To 50
            CardOrder(i) = iTop50(i)
        Next
        sFullHTML = ""
        For i = 1 To 50
            ' Empty ranks (0) produce no row, so a list with gaps renders shorter without
            ' renumbering.
            If iTop50(i) > 0 Then

                Dim sStrengths, sJersey As String

                ' PlayerList is keyed by PlayerID, which supplies the bio fields. The text fields
                ' come from the Players table instead.
                With PlayerList.Item(iTop50(i))
                    ' The Players row is matched on RookieID equal to the PlayerID. lstResults(0)
                    ' requires at least one matching row.
                    lstResults = g_gameDB.loadDataListSQL("SELECT * FROM Players WHERE RookieID = " & .PlayerID)
                    sStrengths = lstResults(0).Item("Strengths")
                    ' Weaknesses are appended after a blank line only when non-empty; otherwise
                    ' only the strengths text is shown.
                    If lstResults(0).Item("Weaknesses") <> "" Then
                        sStrengths = sStrengths & "<br><br>" & lstResults(0).Item("Weaknesses")
                    End If
                    sFullHTML = sFullHTML & "<div class='ui four column grid'>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:190px'>"
                    sFullHTML = sFullHTML & "<div class='image'>"
                    sFullHTML = sFullHTML & "<div class='parent'>"
                    sFullHTML = sFullHTML & "<div class='imgPhoto'>"
                    sFullHTML = sFullHTML & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px'>"
                    sFullHTML = sFullHTML & "</div>"

                    sFullHTML = sFullHTML & "<div class='imgJersey'>"
                    ' Photo names must be at least four characters long for Substring(0, 4). A
                    ' jersey overlay is drawn only for photos under "fac/" or the default photo.
                    If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                        If .TeamID > 0 Then
                            ' The jersey image reuses the team's logo file name inside the jerseys
                            ' folder. A TeamID of 0 or less falls back to FA.png.
                            sJersey = "disk://graphics/players/jerseys/" + TeamList.Item(.TeamID).GetLogoPath
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        ' Other photos get an empty jersey src, so the overlay image element is
                        ' still emitted.
                        sJersey = ""
                    End If
                    sFullHTML = sFullHTML & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
                    sFullHTML = sFullHTML & "</div>"

                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:275px; color:#F3F4F4'>"
                    ' The player's ID is put in a playerID attribute on the player-link anchor
                    ' next to the displayed name.
                    sFullHTML = sFullHTML & "<h2><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></h2>"
                    sFullHTML = sFullHTML & .Age & " years old <br />"

                    sFullHTML = sFullHTML & .GetDisplayHeight & " / " & .Weight & " lbs <br />"
                    sFullHTML = sFullHTML & ConvertIndivPosition(.Position) & "<br />"
                    sFullHTML = sFullHTML & .GetCollege
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:115px'>"
                    sFullHTML = sFullHTML & "<div class='vertical-center'>"
                    ' The logo column is emitted empty for players with no team (TeamID 0 or
                    ' less).
                    If .TeamID > 0 Then
                        sFullHTML = sFullHTML & "<image src='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & "' style='max-width:95px; max-height:95px'>"
                    End If
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:1075px; color:#F3F4F4'>"
                    sFullHTML = sFullHTML & "<div class='vertical-center'>"
                    sFullHTML = sFullHTML & sStrengths
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui divider'></div>"
                End With
            End If
        Next
        ' Replaces the whole content of #magdisplayarea with the built rows in one call.
        webui.html("#magdisplayarea", sFullHTML, False)


        Return Nothing
    End Function
    ''' <summary>
    ''' Renders the sleeper list in the same row layout as the top 50, over ranks 1–10; the return
    ''' value is always Nothing.
    ''' </summary>
    Public Function loadShowUnderRadar(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim sFullHTML As String
        Dim i As Integer
        Dim lstResults As New List(Of Dictionary(Of String, Object))
        ' The same CardOrder reset is done, but only slots 1–10 are set here.
        ClearCardOrder()
        For i = 1 To 10
            CardOrder(i) = iSleepers(i)
        Next
        sFullHTML = ""
        For i = 1 To 10
            ' Ranks with no sleeper assigned are skipped.
            If iSleepers(i) > 0 Then

                Dim sStrengths, sJersey As String

                With PlayerList.Item(iSleepers(i))
                    ' The same Players lookup by RookieID is used; a missing row makes
                    ' lstResults(0) fail.
                    lstResults = g_gameDB.loadDataListSQL("SELECT * FROM Players WHERE RookieID = " & .PlayerID)
                    sStrengths = lstResults(0).Item("Strengths")
                    If lstResults(0).Item("Weaknesses") <> "" Then
                        sStrengths = sStrengths & "<br><br>" & lstResults(0).Item("Weaknesses")
                    End If
                    sFullHTML = sFullHTML & "<div class='ui four column grid'>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:190px'>"
                    sFullHTML = sFullHTML & "<div class='image'>"
                    sFullHTML = sFullHTML & "<div class='parent'>"
                    sFullHTML = sFullHTML & "<div class='imgPhoto'>"
                    sFullHTML = sFullHTML & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px'>"
                    sFullHTML = sFullHTML & "</div>"

                    sFullHTML = sFullHTML & "<div class='imgJersey'>"
                    ' The same jersey rule applies: the overlay is drawn only for "fac/" or
                    ' default photos, using the team jersey or FA.png.
                    If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                        If .TeamID > 0 Then
                            sJersey = "disk://graphics/players/jerseys/" + TeamList.Item(.TeamID).GetLogoPath
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sJersey = ""
                    End If
                    sFullHTML = sFullHTML & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
                    sFullHTML = sFullHTML & "</div>"

                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:275px; color:#F3F4F4'>"
                    sFullHTML = sFullHTML & "<h2><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></h2>"
                    sFullHTML = sFullHTML & .Age & " years old <br />"

                    sFullHTML = sFullHTML & .GetDisplayHeight & " / " & .Weight & " lbs <br />"
                    sFullHTML = sFullHTML & ConvertIndivPosition(.Position) & "<br />"
                    sFullHTML = sFullHTML & .GetCollege
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:115px'>"
                    sFullHTML = sFullHTML & "<div class='vertical-center'>"
                    If .TeamID > 0 Then
                        sFullHTML = sFullHTML & "<image src='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & "' style='max-width:95px; max-height:95px'>"
                    End If
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:1075px; color:#F3F4F4'>"
                    sFullHTML = sFullHTML & "<div class='vertical-center'>"
                    sFullHTML = sFullHTML & sStrengths
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui divider'></div>"
                End With
            End If
        Next
        ' The previous list in the display area is overwritten.
        webui.html("#magdisplayarea", sFullHTML, False)


        Return Nothing
    End Function
    ''' <summary>
    ''' Renders the top 15 for one position chosen by the page's data object, using the same row
    ''' layout; the return value is always Nothing.
    ''' </summary>
    Public Function loadShowTopPos(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim sFullHTML As String
        Dim iPos, i As Integer
        Dim lstResults As New List(Of Dictionary(Of String, Object))

        ' iPos selects the first index of iTopPicks and must be 1–5. For example, "3" gives
        ' iTopPicks(3, 1..15). A value that converts to 0 reads the unused column 0, which is all
        ' zeros, so nothing renders.
        iPos = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iPos", Nothing))
        ClearCardOrder()
        For i = 1 To 15
            ' Fifteen CardOrder slots are filled from the chosen position's column, zeros
            ' included.
            CardOrder(i) = iTopPicks(iPos, i)
        Next
        sFullHTML = ""
        For i = 1 To 15
            ' Ranks with no player for this position are skipped.
            If iTopPicks(iPos, i) > 0 Then

                Dim sStrengths, sJersey As String

                With PlayerList.Item(iTopPicks(iPos, i))
                    ' Strengths and weaknesses come from the Players row whose RookieID matches
                    ' the player.
                    lstResults = g_gameDB.loadDataListSQL("SELECT * FROM Players WHERE RookieID = " & .PlayerID)
                    sStrengths = lstResults(0).Item("Strengths")
                    If lstResults(0).Item("Weaknesses") <> "" Then
                        sStrengths = sStrengths & "<br><br>" & lstResults(0).Item("Weaknesses")
                    End If
                    sFullHTML = sFullHTML & "<div class='ui four column grid'>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:190px'>"
                    sFullHTML = sFullHTML & "<div class='image'>"
                    sFullHTML = sFullHTML & "<div class='parent'>"
                    sFullHTML = sFullHTML & "<div class='imgPhoto'>"
                    sFullHTML = sFullHTML & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px'>"
                    sFullHTML = sFullHTML & "</div>"

                    sFullHTML = sFullHTML & "<div class='imgJersey'>"
                    ' The jersey overlay rule is the same as in the other two handlers.
                    If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                        If .TeamID > 0 Then
                            sJersey = "disk://graphics/players/jerseys/" + TeamList.Item(.TeamID).GetLogoPath
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sJersey = ""
                    End If
                    sFullHTML = sFullHTML & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
                    sFullHTML = sFullHTML & "</div>"

                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:275px; color:#F3F4F4'>"
                    sFullHTML = sFullHTML & "<h2><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></h2>"
                    sFullHTML = sFullHTML & .Age & " years old <br />"

                    sFullHTML = sFullHTML & .GetDisplayHeight & " / " & .Weight & " lbs <br />"
                    sFullHTML = sFullHTML & ConvertIndivPosition(.Position) & "<br />"
                    sFullHTML = sFullHTML & .GetCollege
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:115px'>"
                    sFullHTML = sFullHTML & "<div class='vertical-center'>"
                    ' No logo is shown for players without a team.
                    If .TeamID > 0 Then
                        sFullHTML = sFullHTML & "<image src='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & "' style='max-width:95px; max-height:95px'>"
                    End If
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui column' style='width:1075px; color:#F3F4F4'>"
                    sFullHTML = sFullHTML & "<div class='vertical-center'>"
                    sFullHTML = sFullHTML & sStrengths
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "</div>"
                    sFullHTML = sFullHTML & "<div class='ui divider'></div>"
                End With
            End If
        Next
        ' The position's rows replace whatever list was shown before.
        webui.html("#magdisplayarea", sFullHTML, False)


        Return Nothing
    End Function
End Class
