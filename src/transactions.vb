' Builds the transactions page. On load it fills the header with the loaded league's name, adding
' its logo when the logo file exists, shows today's date and fills a league dropdown.
' loadTransactions reads the chosen league and filter type from the page's data object and maps
' the league to a range of team IDs. It then walks the shared TransactionList backwards one day at
' a time, using MatchesFilter to keep only actions of the requested type. The result is HTML table
' rows grouped under one date heading per day, newest day first, and iLgTransactions holds the
' league between calls.
Imports ElectricUI

Public Class transactions
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Set to the loaded league in OnLoadEnd, then replaced by the page's choice on every
    ''' loadTransactions call.
    ''' </summary>
    Private iLgTransactions As Integer 'Active league being worked with on page

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ' Records this page as the active form in the shared sActiveForm.
        sActiveForm = "Transactions"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub


    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

        Dim sStartDateDisplay As String
        Dim sLeagueName As String = League.GetLeagueName(League.LeagueLoaded)
        ' The logo is shown only when its file exists on disk; otherwise the header holds just the
        ' league name.
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If
        sStartDateDisplay = GetToday()
        webui.setRightWindowRegion(sStartDateDisplay)

        ' Each item's data-value is the league number, which comes back as the "league" value read
        ' by loadTransactions.
        webui.html("#ddselectleague", getLeagues(), False)

        'Set Active league to users team league assignment
        iLgTransactions = League.LeagueLoaded

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    Private Function getLeagues()
        Dim sSQL As System.Text.StringBuilder
        sSQL = New System.Text.StringBuilder()

        sSQL.Append("<div Class='item' data-value='1'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(1) & "'> " & League.GetLeagueName(1) & "</div>")
        sSQL.Append("<div Class='item' data-value='2'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(2) & "'> " & League.GetLeagueName(2) & "</div>")
        ' The foreign league (3) is offered only when IgnoreForeign is False, so the dropdown
        ' holds two or three items.
        If League.IgnoreForeign = False Then
            sSQL.Append("<div Class='item' data-value='3'><image src='disk://graphics/logos/" & League.GetLeagueLogoPath(3) & "'> " & League.GetLeagueName(3) & "</div>")
        End If

        Return sSQL.ToString
    End Function
    ''' <summary>
    ''' Whether an action passes the page's filter (0 keeps every action). Filtering is a
    ''' case-sensitive substring search on the action text, so an action is kept when any keyword
    ''' of its type appears in it.
    ''' </summary>
    Private Function MatchesFilter(sAction As String, iTranType As Integer) As Boolean
        Dim iPos As Integer = -1
        If iTranType = 0 Then Return True
        If iTranType = 1 Then
            'trade
            iPos = sAction.IndexOf("trade")
        ElseIf iTranType = 2 Then
            'signings
            iPos = sAction.IndexOf("sign")
            ' "assign" contains "sign", so "assigned to AAA" first matches at "sign" and is reset
            ' here. It then counts as a signing only if "re-sign", "release" or "fire" also
            ' appears.
            If iPos >= 0 Then If sAction.IndexOf("assign") >= 0 Then iPos = -1
            If iPos = -1 Then iPos = sAction.IndexOf("re-sign")
            If iPos = -1 Then iPos = sAction.IndexOf("release")
            If iPos = -1 Then iPos = sAction.IndexOf("fire")
        ElseIf iTranType = 3 Then
            'demotions
            iPos = sAction.IndexOf("assign")
            If iPos = -1 Then iPos = sAction.IndexOf("recall")
        ElseIf iTranType = 4 Then
            'options
            iPos = sAction.IndexOf("option")
            If iPos = -1 Then iPos = sAction.IndexOf("renounced")
            If iPos = -1 Then iPos = sAction.IndexOf("qualifying")
            If iPos = -1 Then iPos = sAction.IndexOf("extend")
        End If
        ' A filter type other than 0 to 4, such as 5, leaves iPos at -1, so no action passes.
        Return iPos <> -1
    End Function
    Function loadPageItems(webui As WebUI, jsonObj As Object) As Object
        'Landing page
        Return New Dictionary(Of String, Object) From {{"league", League.LeagueLoaded}}
    End Function
    Function loadTransactions(webui As WebUI, jsonObj As Object) As Object
        Dim sBuilder As System.Text.StringBuilder
        Dim sSQL As String
        Dim iIndex As Integer
        Dim iTeamStartNum As Integer    '1,33,or 65
        Dim iTeamEndNum As Integer      '32,64,or 136
        Dim iCurrentDate As Integer
        Dim iTranType As Integer
        Dim iTransNum As Integer
        Dim bPrint As Boolean

        sBuilder = New System.Text.StringBuilder


        ' Any league value other than 1 or 2 falls through to the 65 to 136 team range below.
        iLgTransactions = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "league", Nothing)
        iTranType = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "filtertype", Nothing)
        sBuilder.Append("<thead><tr><th>" & League.GetLeagueName(iLgTransactions) & " Transaction Report</th></tr></thead>")


        'Set up start and end for each league client
        '1=major 2=aaa 3=foreign
        sBuilder.Append("<tbody>")
        If iLgTransactions = 1 Then
            iTeamStartNum = 1
            ' The major league range ends at League.NumTeams rather than at a fixed number.
            iTeamEndNum = League.NumTeams
        ElseIf iLgTransactions = 2 Then
            iTeamStartNum = 33
            iTeamEndNum = 64
        Else
            iTeamStartNum = 65
            iTeamEndNum = 136
        End If

        ' For days up to 363, the report walks back from today to day 1 and then adds days 365 and
        ' 364 of the previous season. For example, GameDate 5 gives days 5, 4, 3, 2, 1, 365 and
        ' 364.
        If League.GameDate <= 363 Then
            iCurrentDate = League.GameDate
            While iCurrentDate >= 1
                iTransNum = 0
                iIndex = TransactionList.Count

                ' The 1-based list is scanned from its newest end. An entry dated before the
                ' current day sets iIndex to 1, so the decrement below ends the scan. This early
                ' stop depends on the list being in ascending date order.
                While iIndex >= 1
                    If TransactionList.Item(iIndex).GameDate = iCurrentDate And TransactionList.Item(iIndex).TeamID >= iTeamStartNum And TransactionList.Item(iIndex).TeamID <= iTeamEndNum Then
                        'print transaction
                        bPrint = MatchesFilter(TransactionList.Item(iIndex).GetAction, iTranType)
                        If bPrint = True Then
                            iTransNum = iTransNum + 1
                            ' The date heading is written only before the first kept entry, so a
                            ' day with no matching transactions adds no rows.
                            If iTransNum = 1 Then sBuilder.Append("<tr><td><b>" & ConvertFullDate(iCurrentDate, False) & "</b></td></tr>")
                            sBuilder.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(TransactionList.Item(iIndex).TeamID).GetLogoPath & "' height='15' width='15'> " & TransactionList.Item(iIndex).GetAction & "</td></tr>")
                        End If
                    ElseIf TransactionList.Item(iIndex).GameDate < iCurrentDate Then
                        iIndex = 1
                    End If
                    iIndex = iIndex - 1
                End While
                ' A blank row separates one day's group from the next.
                If iTransNum > 0 Then sBuilder.Append("<tr><td></td></tr>")
                iCurrentDate = iCurrentDate - 1
            End While
            ' The shared League.SeasonID is lowered while the previous season's days 365 and 364
            ' are formatted by ConvertFullDate, then raised back at the end of the loop, so other
            ' code sees the original value afterwards.
            League.SeasonID = League.SeasonID - 1
            iCurrentDate = 365
            Do
                iTransNum = 0
                iIndex = TransactionList.Count
                While iIndex >= 1
                    If TransactionList.Item(iIndex).GameDate = iCurrentDate And TransactionList.Item(iIndex).TeamID >= iTeamStartNum And TransactionList.Item(iIndex).TeamID <= iTeamEndNum And MatchesFilter(TransactionList.Item(iIndex).GetAction, iTranType) Then
                        iTransNum = iTransNum + 1
                        If iTransNum = 1 Then sBuilder.Append("<tr><td><b>" & ConvertFullDate(iCurrentDate, False) & "</b></td></tr>")
                        sBuilder.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(TransactionList.Item(iIndex).TeamID).GetLogoPath & "' height='15' width='15'> " & TransactionList.Item(iIndex).GetAction & "</td></tr>")
                    ElseIf TransactionList.Item(iIndex).GameDate < iCurrentDate Then
                        iIndex = 1
                    End If
                    iIndex = iIndex - 1
                End While
                ' No separator is added after day 364, since it is the last group in the report.
                If iCurrentDate <> 364 And iTransNum > 0 Then sBuilder.Append("<tr><td></td></tr>")
                iCurrentDate = iCurrentDate - 1
            Loop Until iCurrentDate < 364
            League.SeasonID = League.SeasonID + 1
        Else
            ' GameDate is 364 or higher here, so only days from today down to 364 are listed. For
            ' example, GameDate 365 gives days 365 and 364.
            iCurrentDate = League.GameDate
            Do
                iTransNum = 0
                ' These headings are fixed texts built from SeasonID + 1. Unlike the other branch,
                ' they are written even when no transaction matches that day.
                If iCurrentDate = 364 Then
                    sBuilder.Append("<tr><td><b>June 18, " & League.SeasonID + 1 & "</b></td></tr>")
                ElseIf iCurrentDate = 365 Then
                    sBuilder.Append("<tr><td><b>June 19, " & League.SeasonID + 1 & "</b></td></tr>")
                End If
                iIndex = TransactionList.Count
                While iIndex >= 1
                    If TransactionList.Item(iIndex).GameDate = iCurrentDate And TransactionList.Item(iIndex).TeamID >= iTeamStartNum And TransactionList.Item(iIndex).TeamID <= iTeamEndNum And MatchesFilter(TransactionList.Item(iIndex).GetAction, iTranType) Then
                        iTransNum = iTransNum + 1
                        sBuilder.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(TransactionList.Item(iIndex).TeamID).GetLogoPath & "' height='15' width='15'> " & TransactionList.Item(iIndex).GetAction & "</td></tr>")
                    ElseIf TransactionList.Item(iIndex).GameDate < iCurrentDate Then
                        iIndex = 1
                    End If
                    iIndex = iIndex - 1
                End While
                If iTransNum > 0 Then sBuilder.Append("<tr><td></td></tr>")
                iCurrentDate = iCurrentDate - 1
            Loop Until iCurrentDate < 364
        End If
        sBuilder.Append("</tbody>")


        ' The result is a thead and tbody fragment without an enclosing table tag.
        Return sBuilder.ToString
    End Function

End Class
