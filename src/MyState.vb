' Extends EuiApp with an integer id and a trade-refresh flag behind get/set accessors.
Imports ElectricUI

Public Class MyState : Inherits EuiApp

    Public id As Integer = 0

    Public RefreshAfterTrade As Boolean

    Public Sub setTradeRefresh(ByVal b As Boolean)
        RefreshAfterTrade = b
    End Sub

    Public Function getTradeRefresh() As Boolean
        Return RefreshAfterTrade
    End Function
End Class
