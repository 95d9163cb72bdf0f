' Stand-in for the ElectricUI framework's WebUI (skeleton; the text page host follows).
Namespace ElectricUI

    Public Class WebUI
        Friend Shared OwnerHandle As IntPtr = IntPtr.Zero

        Public Sub html(selector As String, html As String, Optional append As Boolean = False)
        End Sub
        Public Sub executeJavaScript(script As String)
            Console.WriteLine("script: " & script)
        End Sub
        Public Sub GoToPage(page As String, Optional flag As Boolean = False)
        End Sub
        Public Sub setCenterWindowRegion(html As String)
        End Sub
        Public Sub setRightWindowRegion(text As String)
        End Sub
        Public Sub runOnUIThread(a As Action)
            a()
        End Sub
        Public Sub clearHistory()
        End Sub
        Public ReadOnly Property OS As WebUIOS = New WebUIOS
        Public ReadOnly Property Audio As WebUIAudio = New WebUIAudio
        Public Sub messagePumpAll(n As Integer)
        End Sub
        Public Sub setVisible(selector As String, visible As Boolean)
        End Sub
        Public Sub enableNAV()
        End Sub
        Public ReadOnly Property UsingSteam As Boolean
        Public Sub Run(firstPage As String)
        End Sub
        Public Function Execute(actionLine As String) As String
            Return ""
        End Function
    End Class

    Public Class WebUIOS
        Public Function promptForFile(title As String, filterName As String, pattern As String, initialDir As String) As String
            Return ""
        End Function
    End Class

    Public Class WebUIAudio
        Public Sub play(relPath As String, [loop] As Boolean)
        End Sub
    End Class

End Namespace
