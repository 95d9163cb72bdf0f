Imports System.Net.Mail

Public Class cs_dlgdraft
    Inherits ElectricUI.BasePageHandler

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        MyBase.OnLoadEnd(webui, queryStringParams)

    End Sub

#Region "functions"

    Function loadGetLogo(webui As ElectricUI.WebUI, jsonObj As Object) As Object

        Dim data As New Dictionary(Of String, Object)
        Dim diskstring As String

        ' Passes 2 where the draft and lottery handlers pass 1 for the same logo lookup.
        diskstring = "disk://graphics/logos/" & League.GetLeagueLogoPath(2)

        data.Add("logo", diskstring)
        Return data

    End Function

#End Region
End Class
