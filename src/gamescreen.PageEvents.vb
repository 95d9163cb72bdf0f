' Gives the gamescreen page a fixed background image through ICustomPageBackground, while its
' close and unload hooks do nothing.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    ''' <summary>
    ''' The cancel flag keeps the value the caller passed in.
    ''' </summary>
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/gamescreen/gamescreenbg.png"
    End Function
End Class
