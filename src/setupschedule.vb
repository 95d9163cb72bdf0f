' Sets up the season schedule before play continues. OnLoadEnd shows the instructions with Default
' and File Import buttons. loadDefault builds the standard schedule through
' CScheduleMaker.Initialize(False, False). loadImport first checks for schedule.db in
' app/disk/setup_files, then calls Initialize(True, False). After either path succeeds, the
' handler sets EmptyBackStack and sends users with a team to the dashboard, users without one to
' the office, and UserLoaded 0 to the commissioner office.
Imports ElectricUI
Imports System
Imports System.Collections.Generic


Public Class setupschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' One schedule maker per page handler. The default and import paths both use it.
    ''' </summary>
    Private MakeSchedule As New CScheduleMaker
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        webui.setCenterWindowRegion("")
        Dim sb As String = "<div class='ui icon header'>"
        sb = sb & "<i class='basketball ball orange icon'></i>"
        sb = sb & "Before proceeding we will need to setup the schedule for the year. If you wish to use the default scheduling for everything click <b><i>Default</i></b> and if you wish to import a custom created schedule click <b><i>File Import</i></b>.<br><br>Be sure that if you are using an imported schedule that your schedule.db file is placed in the 'app/disk/setup_files' folder and that your tables in the database are properly named."

        sb = sb & "</div>"
        sb = sb & "<div class='inline'>"
        sb = sb & "<button type='button' class='ui ddspb-orange button' id='btndefault'>Default</button>"
        sb = sb & "<button type='button' class='ui ddspb-orange button' id='btnimport'>File Import</button>"
        sb = sb & "</div>"
        webui.html("#boxheader", sb, False)
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub
    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' Builds the schedule before navigating and returns Nothing instead of a done flag.
    ''' </summary>
    Public Function loadDefault(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        DefaultSchedule()
        EmptyBackStack = True
        If UserLoaded > 0 Then
            If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                webui.GoToPage("dashboard.html", True)
            Else
                webui.GoToPage("office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            webui.GoToPage("commishoffice.html", True)
        End If
        Return Nothing
    End Function
    Public Function loadImport(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim ResultObj As New Dictionary(Of String, Object)
        ' The file is looked for under the application folder. If it is missing, a toast is shown,
        ' done is False and the user stays on this page.
        If fileExists(My.Application.Info.DirectoryPath + "/app/disk/setup_files/schedule.db") = True Then
            MakeSchedule.Initialize(True, False)
            ResultObj.Add("done", True)
            EmptyBackStack = True
            If UserLoaded > 0 Then
                If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
                    webui.GoToPage("dashboard.html", True)
                Else
                    webui.GoToPage("office.html", True)
                End If
            ElseIf UserLoaded = 0 Then
                webui.GoToPage("commishoffice.html", True)
            End If
        Else
            ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('The schedule.db file is missing from your app/disk/setup_files folder!')")
            ResultObj.Add("done", False)
        End If
        Return ResultObj

    End Function
    ''' <summary>
    ''' The default build, kept as its own public method so loadDefault runs just this single call.
    ''' </summary>
    Public Sub DefaultSchedule()
        MakeSchedule.Initialize(False, False)
    End Sub


End Class
