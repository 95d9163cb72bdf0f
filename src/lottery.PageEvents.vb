' Supplies the lottery page's fixed background image and, through returnItems, a dictionary of
' three display strings under keys s1, s2 and s3 that describe the lottery rules
' League.LotteryType selects.
Imports ElectricUI

Partial Public Class lottery
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Left empty, so closing this page runs no cleanup of its own.
    ''' </summary>
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    ''' <summary>
    ''' The ByRef cancel flag is never set here, so this page does not block unloading.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String
        Return "app://html/images/lottery/lotterybg.png"
    End Function

    ''' <summary>
    ''' Neither webui nor jsonObj is read; the result depends only on League.LotteryType.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim theItems As New Dictionary(Of String, Object)


        If League.LotteryType = 1 Then
            theItems.Add("s1", "Modern Lottery")
            theItems.Add("s2", "Top four picks are determined by lottery drawing")
            theItems.Add("s3", "Worst three teams have same chance to win and chances progress down by team from there")
        ElseIf League.LotteryType = 2 Then
            theItems.Add("s1", "Former Lottery")
            theItems.Add("s2", "Top three picks are determined by lottery drawing")
            theItems.Add("s3", "Chance to win gets progressively worse with each team starting with the team with the worst record")
        Else
            ' Any value other than 1 or 2, such as 0 or 3, reaches this branch and gets the
            ' equal-chance text.
            theItems.Add("s1", "Equal Chance Lottery")
            theItems.Add("s2", "Top three picks are determined by lottery drawing")
            theItems.Add("s3", "All teams have the same chance of winning regardless of record")
        End If

        Return theItems
    End Function

End Class
