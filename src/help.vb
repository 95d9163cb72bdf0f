' Runs a help page in an ElectricUI app. When loading starts, it records the page as the active
' form. When loading ends, it fills the center window region with a fixed title and the right
' region with the text from GetToday. loadHelp takes a JavaScript data object whose "i" field
' picks which external resource to open: a web page through the shell or a local PDF help file.
Imports ElectricUI
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Binary

Public Class help
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Binds to the ANSI version of Win32 ShellExecute. A null operation uses the default verb, so
    ''' a URL opens in the default browser, and show command 1 shows that window normally.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Sub New()

    End Sub

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' sActiveForm is set before the page renders so other code can tell the help page is
        ' showing.
        sActiveForm = "Help"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webUI As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim rstr As String
        Dim lstr As String = "Draft Day Sports: Pro Basketball 2022"

        webui.setCenterWindowRegion(lstr)

        rstr = GetToday()

        webui.setRightWindowRegion(rstr)
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Public Function loadHelp(webui As WebUI, jsonObj As Object)
        Dim helpval As Integer
        helpval = HelperLib.getValueFromJSDataObject(jsonObj, "i", Nothing)

        ' Each value from 1 to 8 opens one resource, and any other value does nothing.
        If helpval = 1 Then
            ShellExecute(0, vbNullString, "http://www.examplegames.example/support/", vbNullString, vbNullString, 1)
        ElseIf helpval = 2 Then
            ShellExecute(0, vbNullString, "http://www.examplegames.example/board/", vbNullString, vbNullString, 1)
        ElseIf helpval = 3 Then
            ' Process.Start lets the OS open the PDF in its associated viewer, using a path under
            ' the application's install directory.
            Process.Start(My.Application.Info.DirectoryPath + "\app\data\DDSPBhelp.pdf")
        ElseIf helpval = 4 Then
            ShellExecute(0, vbNullString, "http://www.twitter.com/examplegames/", vbNullString, vbNullString, 1)
        ElseIf helpval = 5 Then
            ShellExecute(0, vbNullString, "http://www.youtube.com/c/examplegames/", vbNullString, vbNullString, 1)
        ElseIf helpval = 6 Then
            ShellExecute(0, vbNullString, "http://www.facebook.com/examplegames/", vbNullString, vbNullString, 1)
        ElseIf helpval = 7 Then
            ShellExecute(0, vbNullString, "http://www.instagram.com/examplegames/", vbNullString, vbNullString, 1)
        ElseIf helpval = 8 Then
            ShellExecute(0, vbNullString, "http://www.twitch.tv/examplegames/", vbNullString, vbNullString, 1)
        End If

        ' Returns Nothing for every value of "i", so callers get no result.
        Return Nothing
    End Function

End Class
