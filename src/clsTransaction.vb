Option Strict Off
Option Explicit On
''' <summary>
''' One transaction line; Action holds its text.
''' </summary>
Public Class clsTransaction
    Public Season As Integer
    Public GameDate As Integer
    Public TeamID As Integer
    Private Action As String

    Public Function GetAction() As String
        GetAction = Action
    End Function

    Public Sub SetAction(ByVal sAction As String)
        Action = sAction
    End Sub

End Class
