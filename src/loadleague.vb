''' <summary>
''' Where a new league (create4.loadLeague) and a loaded save (mainmenu) arrive. A new league, which
''' has no league database open yet, is built here. Then the league's one human is logged in and
''' goes to his office; a league with no human, or with several, goes to the commissioner
''' (UserLoaded 0), from where usermenu.loadLogin logs a user in.
''' </summary>
Public Class loadleague
    Inherits BasePageHandler

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim iHumans As Integer
        Dim iUser As Integer

        If g_gameDB Is Nothing Then
            Dim oBuild As New create4
            oBuild.BuildLeague()
        End If

        For i As Integer = 1 To NonPlayerList.Count
            If NonPlayerList.Item(i).IsHuman = True Then
                iHumans += 1
                iUser = NonPlayerList.Item(i).NonPlayerID
            End If
        Next i
        If iHumans <> 1 Then iUser = 0

        EmptyBackStack = True
        UserLoaded = iUser
        If UserLoaded = 0 Then
            MPCommishLogin = True
            webui.GoToPage("commishoffice.html", True)
        Else
            League.TeamLoaded = NonPlayerList.Item(UserLoaded).TeamID
            ' The league whose name the pages show: 1 pro, 2 development, 3 European.
            If League.TeamLoaded > 64 Then
                League.LeagueLoaded = 3
            ElseIf League.TeamLoaded > 32 Then
                League.LeagueLoaded = 2
            Else
                League.LeagueLoaded = 1
            End If
            webui.GoToPage("office.html", True)
        End If
    End Sub

End Class
