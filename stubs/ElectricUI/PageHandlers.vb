' Stand-in for the ElectricUI framework (HTML page UI): the page handler base class, the page
' interfaces and the application class, as the program uses them (see the host in WebUI.vb).
Namespace ElectricUI

    ''' <summary>Marker for a page handler; passed to modals as the active page.</summary>
    Public Interface IPageHandler
    End Interface

    Public Interface ICustomPageBackground
        Function GetBackgroundURL() As String
    End Interface

    ''' <summary>An include (sidemenu, usermenu, inc_saveas) embedded in a page.</summary>
    Public Interface IPageIncludeHandler
        Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        Sub JavaScriptContextCreated(webui As WebUI)
        Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        Sub CloseDown(webui As WebUI)
    End Interface

    ''' <summary>A modal shown over the page (playercard).</summary>
    Public Interface IPageModal
        Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object)
        Sub OnClose(webui As WebUI, activePageHandler As IPageHandler)
    End Interface

    ''' <summary>Base of every page handler. IWin32Window so that MessageBox.Show(Me, ...) works.</summary>
    Public Class BasePageHandler
        Implements ICustomPageBackground, IPageHandler, IWin32Window

        Public Overridable Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        End Sub
        Public Overridable Sub JavaScriptContextCreated(webui As WebUI)
        End Sub
        Public Overridable Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        End Sub
        Public Overridable Sub CloseDown(webui As WebUI)
        End Sub
        Public Overridable Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
        End Sub
        Public Overridable Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
            Return ""
        End Function

        Private ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Return WebUI.OwnerHandle
            End Get
        End Property
    End Class

    ''' <summary>The application object the program's MyState derives from.</summary>
    Public Class EuiApp
    End Class

End Namespace
