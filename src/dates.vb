' Fills the page's window regions when it loads. On load start it sets the shared sActiveForm to
' "KeyDates". On load end it shows the league name in the centre region, with the logo in front of
' it when the logo file exists, and today's date in the right region. The background image is a
' fixed path.
Option Explicit On
Option Strict On

Imports System.Data.SQLite
Imports ElectricUI

Class dates
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private iLgFinances As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' This runs before OnLoadEnd, so sActiveForm already names this page while the regions are
        ' filled.
        sActiveForm = "KeyDates"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim strBuff1 As String
        Dim strBuff2 As String

        'get league name
        strBuff1 = League.GetLeagueName(League.LeagueLoaded)

        'display league logo if present
        If (Not fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) = True) Then
            ' When there is no logo file, the centre region shows only the league name as text.
            webui.setCenterWindowRegion(strBuff1)
        Else
            ' The height of 27 and middle alignment keep the logo level with the league name after
            ' it.
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 " &
                    "src=disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & strBuff1)
        End If

        'get today's date
        strBuff2 = GetToday()
        webui.setRightWindowRegion(strBuff2)

    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)
    End Sub
#Region "ICustomPageBackground Implementation"
    ''' <summary>
    ''' The path is a constant, so every league gets the same background.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
#End Region
End Class
