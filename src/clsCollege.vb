Option Strict Off
Option Explicit On
''' <summary>
''' One college (CollegeList) or country (CountryList), keyed in its list by CollegeName.
''' </summary>
Public Class clsCollege
    ''' <summary>
    ''' CollegeName is the key clsCollegeList.Add stores this entry under, so set it before adding;
    ''' changing it afterwards does not re-key the list entry.
    ''' </summary>
    Private CollegeName As String
    Private CollegeLogo As String
    ''' <summary>
    ''' The draft counts and Prestige are public fields with no range checks, and this class keeps
    ''' no rule linking them.
    ''' </summary>
    Public NumDrafted As Integer
    Public HighestDrafted As Integer
    Public NumFirstPicks As Integer
    Public NumTopFivePicks As Integer
    Public Prestige As Integer

    Public Function GetCollegeName() As String
        GetCollegeName = CollegeName
    End Function

    Public Sub SetCollegeName(ByVal sCollegeName As String)
        CollegeName = sCollegeName
    End Sub

    Public Function GetCollegeLogo() As String
        GetCollegeLogo = CollegeLogo
    End Function

    Public Sub SetCollegeLogo(ByVal sCollegeLogo As String)
        CollegeLogo = sCollegeLogo
    End Sub

End Class
