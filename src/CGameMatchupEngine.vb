''' <summary>
''' Public class with no members; instances carry no state or behavior.
''' </summary>
Public Class CGameMatchupEngine


End Class
