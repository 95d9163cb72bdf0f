Option Strict Off
Option Explicit On
''' <summary>
''' One kind of injury, found in InjuryList by InjuryID. EffShooting is the percentage of the
''' shooting ratings left while playing hurt.
''' </summary>
Public Class clsInjury
    Public InjuryID As Integer
    Private InjuryName As String
    Public InjuryCode As Integer
    Public EffShooting As Integer

    Public Function GetInjuryName() As String
        GetInjuryName = InjuryName
    End Function

    Public Sub SetInjuryName(ByVal sInjuryName As String)
        InjuryName = sInjuryName
    End Sub

End Class
