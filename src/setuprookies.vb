' Lets the user create next season's rookie draft class in one of three ways. The game can
' generate it (Default), it can be imported from PBDraft.rkf in the league's save folder, or it
' can be pulled from a DDS:CB league file. OnLoadEnd enables Default and File Import, or only
' DDS:CB Pull, depending on whether a DDS:CB path is set. Each load handler runs the shared
' CRookieGen, sets EmptyBackStack and moves to the dashboard, the office or the commissioner
' office, depending on UserLoaded. DefaultClass decides between a generated class, a random unused
' historical draft and the next season's historical draft.
Imports ElectricUI
Imports System
Imports System.Collections.Generic

Public Class setuprookies
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' One generator instance per page handler. All three load handlers use it.
    ''' </summary>
    Private MakeRookies As New CRookieGen
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        webui.setCenterWindowRegion("")
        Dim sb As String = "<div class='ui icon header'>"
        sb = sb & "<i class='basketball ball orange icon'></i>"
        ' The DDS:CB path counts as unset when it is "none", empty or a single space. In that case
        ' Default and File Import are enabled and DDS:CB Pull is disabled; any other path reverses
        ' this. The two inner branches differ only in their explanation text.
        If ModGlobals.League.GetDDSCBPath = "none" Or ModGlobals.League.GetDDSCBPath = "" Or ModGlobals.League.GetDDSCBPath = " " Then
            If ModGlobals.League.RandomDraftClass = True Then
                sb = sb & "You have chosen for your historical replay to randomize historical draft classes. Click <b><i>Default</i></b> to have the game generate the rookie class (it will generate a fictional draft class if no others are available) or you can import a file of rookies. Click <b><i>File Import</i></b> option after placing a custom database file in the app/disk/saves/yourleague folder titled PBDraft.rkf."
                sb = sb & "</div>"
                sb = sb & "<div class='inline'>"
                sb = sb & "<button type='button' class='ui ddspb-orange button' id='btndefault'>Default</button>"
                sb = sb & "<button type='button' class='ui ddspb-orange button' id='btnimport'>File Import</button>"
                sb = sb & "<button type='button' class='ui blue disabled button' id='btnautoddscb'>DDS:CB Pull</button>"
                sb = sb & "</div>"
            Else
                sb = sb & "This step will setup the rookie class to be drafted next season. Click <b><i>Default</i></b> to have the game generate the rookie class or you can import a file of rookies. Click <b><i>File Import</i></b> option after placing a custom database file in the app/disk/saves/yourleague folder titled PBDraft.rkf."
                sb = sb & "</div>"
                sb = sb & "<div class='inline'>"
                sb = sb & "<button type='button' class='ui ddspb-orange button' id='btndefault'>Default</button>"
                sb = sb & "<button type='button' class='ui ddspb-orange button' id='btnimport'>File Import</button>"
                sb = sb & "<button type='button' class='ui blue disabled button' id='btnautoddscb'>DDS:CB Pull</button>"
                sb = sb & "</div>"
            End If
        Else
            sb = sb & "You have chosen to integrate your league with Draft Day Sports: College Basketball. The game will automatically update potential draftees from your DDS:CB league file starting when you click DDS:CB UPDATE. During the season the draftees will automatically be pulled from your latest DDS:CB file with the final data pull happening when you end your current DDS:PB season. Be sure that you continue to simulate your league in DDS:CB alongside this one and be sure that you have advanced past the 'end season' option in DDS:CB before viewing the year end awards in your DDS:PB league. At that time the final rookie pool will be set."
            sb = sb & "</div>"
            sb = sb & "<div class='inline'>"
            sb = sb & "<button type='button' class='ui ddspb-orange disabled button' id='btndefault'>Default</button>"
            sb = sb & "<button type='button' class='ui ddspb-orange disabled button' id='btnimport'>File Import</button>"
            sb = sb & "<button type='button' class='ui blue button' id='btnautoddscb'>DDS:CB Pull</button>"
            sb = sb & "</div>"
        End If

        ' The whole header, with its text and buttons, is written into #boxheader in one call.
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
    ''' Builds the class with DefaultClass before navigating, so the rookies exist by the time the
    ''' next page loads. Returns Nothing rather than a done flag.
    ''' </summary>
    Public Function loadDefault(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        DefaultClass()
        EmptyBackStack = True
        ' Users with UserLoaded above 0 go to the dashboard if their non-player record has a team
        ' (TeamID above 0), and to the office if not. UserLoaded 0 goes to the commissioner
        ' office. A negative value causes no navigation. Every load handler here uses this same
        ' routing.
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
        ' The file is looked for at the application folder, then app/disk/saves, then the save
        ' name, then PBDraft.rkf. Only if it exists is the generator run in import mode.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName(Nothing) & "/PBDraft.rkf") = True Then
            MakeRookies.Initialize(True)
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
            ' When the file is missing, a toast is shown through the global web UI and done is
            ' False. The page stays put, so the user can place the file and try again.
            ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('The PBDraft.rkf file is missing from your league folder!')")
            ResultObj.Add("done", False)
        End If
        Return ResultObj

    End Function
    Public Function loadDDSCB(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim ResultObj As New Dictionary(Of String, Object)
        ' GetDDSCBFiles returns a name that is appended to the DDS:CB path. That file must exist
        ' before InitDDSCB is given the same name.
        Dim sYear As String = GetDDSCBFiles()
        If fileExists(League.GetDDSCBPath & sYear) = True Then
            MakeRookies.InitDDSCB(sYear)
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
            ResultObj.Add("done", True)
        Else
            ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('Your DDS:College Basketball association must be advanced past the report buying stage before you can run this procedure')")
            ResultObj.Add("done", False)
        End If
        Return ResultObj
    End Function
    ''' <summary>
    ''' Picks where the default rookie class comes from. Non-historical leagues always get a
    ''' generated class. Historical leagues either get a random unused historical draft (when
    ''' RandomDraftClass is set) or the historical draft for the next season.
    ''' </summary>
    Public Sub DefaultClass()
        Dim iList(50) As Integer
        Dim iCount, iRand As Integer
        Dim rsUsed As New List(Of Dictionary(Of String, Object))
        Dim listParams As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        If League.Historical = False Then
            MakeRookies.Initialize(False)
            Exit Sub
        End If
        If League.RandomDraftClass = True Then
            ' iList has slots 1 to 50, so DraftsUsed may hold at most 50 unused seasons.
            For i = 1 To 50
                iList(i) = 0
            Next
            iCount = 0
            rsUsed = g_gameDB.loadDataListSQL("SELECT * FROM DraftsUsed")
            ' Collects the SeasonIDs still marked unused into iList, in slots 1 to iCount.
            For Each p In rsUsed

                If p("Used") = False Then
                    iCount = iCount + 1
                    iList(iCount) = p("SeasonID")
                End If
            Next
            ' If no historical draft is unused, the code falls back to a generated class.
            If iCount > 0 Then
                ' iRand is a position in iList, drawn between 1 and iCount.
                iRand = RandomRange(1, iCount)
                listParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                listParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Used", .value = True})
                listParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@SeasonID", .value = iList(iRand)})
                Dim sSQL As String = "UPDATE DraftsUsed SET Used = @Used WHERE SeasonID = @SeasonID"
                ' The chosen season is marked Used before its draft is loaded. This way later
                ' seasons cannot pick the same historical class again.
                g_gameDB.preparedInsert(sSQL, listParams, Nothing)
                MakeRookies.InitHistorical(iList(iRand))
            Else
                MakeRookies.Initialize(False)
            End If
        Else
            ' Opens the shipped historical database. Only the MaxYear in the first row of Info is
            ' used, so Info must have at least one row.
            Dim hisDB As Object = New ElectricUI.Au.DataAccess.SQLite(My.Application.Info.DirectoryPath + "/app/disk/setup_files/historical.db", True, False)
            rsUsed = hisDB.loadDataListSQL("SELECT * FROM Info")
            Dim bMakeGSG As Boolean
            ' The next season's historical draft is used only if it lies within the data. For
            ' example, with MaxYear 50 and SeasonID 49, InitHistorical(50) runs. With SeasonID 50,
            ' a generated class is made instead.
            If rsUsed(0)("MaxYear") <= ModGlobals.League.SeasonID Then
                bMakeGSG = False
            Else
                bMakeGSG = True
            End If
            If bMakeGSG = True Then
                MakeRookies.InitHistorical(ModGlobals.League.SeasonID + 1)
            Else
                MakeRookies.Initialize(False)
            End If

        End If


    End Sub


End Class
