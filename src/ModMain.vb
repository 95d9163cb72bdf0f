''' <summary>
''' The program's start: creates the application state and the page host, then shows the splash page
''' and runs the host on to the main menu, which checks Steam ownership or the licence.
''' </summary>
Partial Public Module ModMain

    Public Sub Main()
        Dim app As New MyState()
        g_webUI = New WebUI()
        g_webUI.GoToPage("splash.html")
        g_webUI.Run("mainmenu.html")
    End Sub

End Module
