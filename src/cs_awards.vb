' Defers page loading entirely to the base handler and defines no data functions.
Imports System.Net.Mail

Public Class cs_awards
    Inherits ElectricUI.BasePageHandler

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        MyBase.OnLoadEnd(webui, queryStringParams)

    End Sub

#Region "functions"


#End Region
End Class
