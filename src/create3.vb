''' <summary>
''' Custom path step after create2: names the league (s1, its abbreviation and save name, refused
''' like the quick start's when that save exists) and gives it the quick start's settings with
''' create2's choices, then moves on to create4.
''' </summary>
Public Class create3
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Collections.Specialized.NameValueCollection)
        webui.setCenterWindowRegion(" ")
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/createbg.jpg"
    End Function

    Public Function loadContinue(webui As WebUI, jsonObj As Object)
        Dim oCreate As New create
        oCreate.sNameCheck = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & oCreate.sNameCheck & ".pbb") = True Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You already have a saved game with that abbreviation. Choose another abbreviation or remove the folder and the .pbb file with the corresponding abbreviation in your DDSPB22/app/disk/saves directory')")
        Else
            oCreate.SetupLeagueSettings()
            ' create2's roster choice: a historical roster makes a historical league; the
            ' multiplayer and universe modes make a multiplayer league.
            League.Historical = (CV_RosterType = 1)
            League.IsMPLeague = (CV_Mode = 2 Or CV_Mode = 3)
            webui.GoToPage("create4.html", True)
        End If
        Return Nothing
    End Function

    Public Function loadCancel(webui As WebUI, jsonObj As Object)
        webui.GoToPage("mainmenu.html", True)
        Return Nothing
    End Function

End Class
