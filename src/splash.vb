' A splash page handler whose only work is to supply splash.png as its background through
' ICustomPageBackground. Its lifecycle overrides do nothing.
Imports ElectricUI

Public Class splash
    Inherits BasePageHandler
    Implements ICustomPageBackground
    Private bLicenseOK As Boolean
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub
    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/splash.png"
    End Function
End Class
