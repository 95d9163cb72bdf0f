Option Strict Off
Option Explicit On
''' <summary>
''' One staff suggestion.
''' </summary>
Public Class clsSuggestion
    ''' <summary>
    ''' These are seven public Integer fields with no logic. Each starts at 0 until the code that
    ''' builds a suggestion assigns it.
    ''' </summary>
    Public SuggestionID As Integer
    Public TeamID As Integer
    Public SuggestedBy As Integer
    Public SuggestedTo As Integer
    Public Player As Integer
    Public Length As Integer
    Public TimeExpired As Integer

End Class
