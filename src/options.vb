' Backs the league options page. OnLoadEnd puts the league name, with its logo when the logo file
' exists, and the current date into the window header. loadPageItems returns the current setting
' values in a dictionary keyed by control name, and fills the team dropdown and the DDS:CB path
' label directly. Each loadUpdate function reads one value from the incoming JS data object and
' writes it onto League or a global. Only the dashboard-names handler also writes its value to the
' gamesettings.db file. The DDS:CB handlers keep UseOutsideRookies, the stored path and the
' #ddscblink label consistent with each other.
Imports System.Data.SQLite
Imports ElectricUI
Imports System.Collections.Specialized
Imports System.Net.WebRequestMethods
Imports System.Text
Imports System.Windows.Forms
Imports System.Linq

Public Class options
    Inherits BasePageHandler

    Implements ICustomPageBackground
    ' ////////////////////////////////////////////////////////////////////////////// '
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        ' Records this page in the shared sActiveForm global as soon as loading starts, before any
        ' content is built.
        sActiveForm = "Options"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        Dim sTodayHeader As String
        Dim sTeamName As String

        sTeamName = League.GetLeagueName(League.LeagueLoaded)
        If fileExists(League.GetLogoPath & League.GetLeagueLogoPath(League.LeagueLoaded)) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=" &
                                        "disk://graphics/logos/" & League.GetLeagueLogoPath(League.LeagueLoaded) & "> " & sTeamName)
        Else
            webui.setCenterWindowRegion(sTeamName)
        End If
        ' GetToday's string is placed unchanged in the right header region.
        sTodayHeader = GetToday()

        webui.setRightWindowRegion(sTodayHeader)
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Values are passed raw from League: booleans for the switches, and numbers for simstyle,
    ''' injuryfactor, threefactor, paceadjustment and lotterystyle. The team list and the DDS:CB
    ''' path are written straight into page elements as side effects rather than returned in the
    ''' dictionary.
    ''' </summary>
    Public Function loadPageItems(webui As WebUI, jsonObj As Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim sPath As String

        dict.Add("injurystop", League.StopOnInjury)
        dict.Add("emailstop", League.StopOnEmail)
        dict.Add("autosim", League.AutoSim)
        dict.Add("priorday", League.ShowPriorSimDay)
        dict.Add("simstyle", League.SimStyle)
        dict.Add("autosave", League.AutoSave)
        dict.Add("gamelogs", League.MakeGameLogs)
        dict.Add("dashboardnames", g_UseDashboardName)
        dict.Add("ignoremilestones", League.IgnoreMilestones)

        ' allowhist is True only when a user is loaded, GameDate equals 107, that user's
        ' NonPlayerList entry has TeamID 0, and the league is not multiplayer. Only in that case
        ' is the team dropdown filled.
        If UserLoaded > 0 Then
            If League.GameDate = 107 And NonPlayerList.Item(UserLoaded).TeamID = 0 And League.IsMPLeague = False Then
                webui.html("#ddselectteam", getTeams())
                dict.Add("allowhist", True)
            Else
                dict.Add("allowhist", False)
            End If
        Else
            dict.Add("allowhist", False)
        End If

        dict.Add("autodepth", League.AutoDepth)
        dict.Add("automanage", League.AutoManage)
        dict.Add("autooffseason", League.AutoOffseason)
        dict.Add("increasecap", League.UseInflation)
        dict.Add("traderestrictions", League.ConsecutivePicksRule)
        dict.Add("summerinjuries", League.AllowSummerInjuries)
        dict.Add("disabletrades", League.DisableTrades)
        dict.Add("injuryfactor", League.InjuryFactor)
        dict.Add("threefactor", League.ThreeFactor)
        dict.Add("paceadjustment", League.PaceAdjustment)
        dict.Add("lotterystyle", League.LotteryType)

        dict.Add("allowforeign", League.UseForeign)
        dict.Add("allowhs", League.UseHighSchool)
        dict.Add("cblink", League.UseOutsideRookies)
        If League.UseOutsideRookies = True Then
            ' Backslashes are turned into forward slashes for display only; the stored path keeps
            ' its original form.
            sPath = League.GetDDSCBPath
            sPath = sPath.Replace("\", "/")
            webui.html("#ddscblink", sPath)
        Else
            webui.html("#ddscblink", "N/A")
        End If

        Return dict
    End Function

    ''' <summary>
    ''' Builds dropdown HTML for teams with HumanOwned False, sorted by "City Team" name. Each
    ''' team's ID goes into a parallel array at the same index as its name, and index 0 of both
    ''' arrays is never used.
    ''' </summary>
    Private Function getTeams()
        Dim sOutput As StringBuilder = New StringBuilder
        Dim iCtr As Short
        Dim j As Short
        Dim sNames(0 To 33) As String
        Dim iTeamID(0 To 33) As Short
        Dim sTemp As String
        Dim iTemp As Short
        Dim iTix As Short = 0
        Dim sDisplay As String

        For iCtr = 1 To 32
            sNames(iCtr) = ""
            iTeamID(iCtr) = 0
        Next

        For iCtr = 1 To League.NumTeams
            If TeamList.Item(iCtr).HumanOwned = False Then
                iTix = iTix + 1
                sNames(iTix) = TeamList.Item(iCtr).GetCityName & " " & TeamList.Item(iCtr).GetTeamName
                iTeamID(iTix) = TeamList.Item(iCtr).TeamID
            End If
        Next

        ' Bubble sort over the iTix filled slots, swapping the ID with its name so the pairs stay
        ' together. For example, names ("Boston B", "Austin A") with IDs (5, 2) become ("Austin
        ' A", "Boston B") with IDs (2, 5). With zero or one team, the inner loop does not run.
        For iCtr = 1 To iTix
            For j = 1 To iTix - 1
                If sNames(j) > sNames(j + 1) Then
                    sTemp = sNames(j)
                    sNames(j) = sNames(j + 1)
                    sNames(j + 1) = sTemp
                    iTemp = iTeamID(j)
                    iTeamID(j) = iTeamID(j + 1)
                    iTeamID(j + 1) = iTemp
                End If
            Next
        Next

        ' The first item carries data-value 0, the same TeamID value that loadPageItems treats as
        ' a user with no team.
        sOutput.Append("<div Class='item' data-value='" & 0 & "'> -- NO TEAM --</div>")
        For iCtr = 1 To iTix
            ' Each display name gets a trailing space before it is wrapped in its item div.
            sDisplay = sNames(iCtr) & " "
            sOutput.Append("<div Class='item' data-value='" & iTeamID(iCtr) & "'>" & sDisplay & "</div>")
        Next

        Return sOutput.ToString
    End Function

    ''' <summary>
    ''' Shows the pattern the update handlers follow: read "bVal" from the data object, convert it
    ''' implicitly to Boolean, store it on League, and return Nothing.
    ''' </summary>
    Public Function loadUpdateInjuryStop(webui As WebUI, jsonObj As Object)
        Dim bInjuryVal As Boolean

        bInjuryVal = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.StopOnInjury = bInjuryVal

        Return Nothing
    End Function

    Public Function loadUpdateEmailStop(webui As WebUI, jsonObj As Object)
        Dim bEmailVal As Boolean

        bEmailVal = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.StopOnEmail = bEmailVal

        Return Nothing
    End Function

    Public Function loadUpdatePriorDay(webui As WebUI, jsonObj As Object)
        Dim bDayVal As Boolean

        bDayVal = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.ShowPriorSimDay = bDayVal

        Return Nothing
    End Function

    Public Function loadUpdateAutoSim(webui As WebUI, jsonObj As Object)
        Dim bSimVal As Boolean

        bSimVal = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoSim = bSimVal

        Return Nothing
    End Function

    Public Function loadUpdateSimStyle(webui As WebUI, jsonObj As Object)
        Dim iSimStyle As Short

        ' The value is read under "iVal" instead of "bVal" and converted to Short.
        iSimStyle = HelperLib.getValueFromJSDataObject(jsonObj, "iVal")
        League.SimStyle = iSimStyle

        Return Nothing
    End Function

    Public Function loadUpdateAutoSave(webui As WebUI, jsonObj As Object)
        Dim bAutoSave As Boolean

        bAutoSave = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoSave = bAutoSave

        Return Nothing
    End Function

    Public Function loadUpdateGameLogs(webui As WebUI, jsonObj As Object)
        Dim bGameLogs As Boolean

        bGameLogs = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.MakeGameLogs = bGameLogs

        Return Nothing
    End Function

    Public Function loadUpdateSummerInjuries(webui As WebUI, jsonObj As Object)
        Dim bSumInj As Boolean

        bSumInj = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.AllowSummerInjuries = bSumInj

        Return Nothing
    End Function

    ''' <summary>
    ''' The stored value is the inverse of the incoming one. A bVal of True sets DisableTrades to
    ''' False, and False sets it to True.
    ''' </summary>
    Public Function loadUpdateDisableTrades(webui As WebUI, jsonObj As Object)
        Dim bDTrades As Boolean

        bDTrades = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        If bDTrades = True Then
            League.DisableTrades = False
        Else
            League.DisableTrades = True
        End If

        Return Nothing
    End Function

    Public Function loadUpdateDashboardNames(webui As WebUI, jsonObj As Object)
        ' The database path is built from the application's install directory, not the current
        ' working directory.
        Dim sConString As String = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim scmd As SQLiteCommand = New SQLiteCommand

        ' The global is set before the database write, so it keeps the new value even if the write
        ' throws.
        g_UseDashboardName = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")

        Try
            scmd.Connection = New SQLiteConnection(sConString)
            scmd.Connection.Open()
            ' The UPDATE has no WHERE clause, so every row in Settings gets the new value.
            scmd.CommandText = "UPDATE Settings SET DashboardByName = @DashboardByName"
            scmd.Parameters.AddWithValue("@DashboardByName", g_UseDashboardName)
            scmd.ExecuteNonQuery()
        Finally
            ' With no Catch, a failure still propagates to the caller, but the connection is
            ' closed and the command disposed first.
            If scmd.Connection IsNot Nothing Then scmd.Connection.Close()
            scmd.Dispose()
        End Try

        Return Nothing
    End Function

    Public Function loadUpdateMilestones(webui As WebUI, jsonObj As Object)
        Dim bMilestones As Boolean

        bMilestones = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.IgnoreMilestones = bMilestones

        Return Nothing
    End Function

    Public Function loadUpdateAutoDepth(webui As WebUI, jsonObj As Object)
        Dim bAutoDepth As Boolean

        bAutoDepth = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoDepth = bAutoDepth

        Return Nothing
    End Function

    Public Function loadUpdateAutoManage(webui As WebUI, jsonObj As Object)
        Dim bAutoManage As Boolean

        bAutoManage = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoManage = bAutoManage

        Return Nothing
    End Function

    Public Function loadUpdateAutoOffseason(webui As WebUI, jsonObj As Object)
        Dim bAutoOffseason As Boolean

        bAutoOffseason = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoOffseason = bAutoOffseason

        Return Nothing
    End Function

    Public Function loadUpdateIncreaseCap(webui As WebUI, jsonObj As Object)
        Dim bIncreaseCap As Boolean

        bIncreaseCap = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.UseInflation = bIncreaseCap

        Return Nothing
    End Function

    Public Function loadUpdateTradeRestrictions(webui As WebUI, jsonObj As Object)
        Dim bTradeRestr As Boolean

        bTradeRestr = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.ConsecutivePicksRule = bTradeRestr

        Return Nothing
    End Function

    Public Function loadUpdateInjuryFactor(webui As WebUI, jsonObj As Object)
        Dim iInjuryFactor As Short

        ' These numeric handlers use their own keys ("injuryfactor", "threefactor", "paceadj")
        ' instead of "iVal".
        iInjuryFactor = HelperLib.getValueFromJSDataObject(jsonObj, "injuryfactor")
        League.InjuryFactor = iInjuryFactor

        Return Nothing
    End Function

    Public Function loadUpdateThreeFactor(webui As WebUI, jsonObj As Object)
        Dim iThreeFactor As Short

        iThreeFactor = HelperLib.getValueFromJSDataObject(jsonObj, "threefactor")
        League.ThreeFactor = iThreeFactor

        Return Nothing
    End Function

    Public Function loadUpdatePaceAdjustment(webui As WebUI, jsonObj As Object)
        Dim iPaceAdjustment As Short

        iPaceAdjustment = HelperLib.getValueFromJSDataObject(jsonObj, "paceadj")
        League.PaceAdjustment = iPaceAdjustment

        Return Nothing
    End Function

    Public Function loadUpdateLotteryStyle(webui As WebUI, jsonObj As Object)
        Dim iLotteryStyle As Short

        iLotteryStyle = HelperLib.getValueFromJSDataObject(jsonObj, "iVal")
        League.LotteryType = iLotteryStyle

        Return Nothing
    End Function

    Public Function loadUpdateAllowForeign(webui As WebUI, jsonObj As Object)
        Dim bAllowForeign As Boolean

        bAllowForeign = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.UseForeign = bAllowForeign

        Return Nothing
    End Function

    Public Function loadUpdateAllowHS(webui As WebUI, jsonObj As Object)
        Dim bAllowHS As Boolean

        bAllowHS = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.UseHighSchool = bAllowHS

        Return Nothing
    End Function

    ''' <summary>
    ''' The label is reset to "N/A" whether the link is being turned on or off. Turning it off also
    ''' stores the path "none". Turning it on leaves the path as it was until loadChangeLink sets
    ''' one.
    ''' </summary>
    Public Function loadUpdateCBLink(webui As WebUI, jsonObj As Object)
        Dim bAllowCBLink As Boolean

        bAllowCBLink = HelperLib.getValueFromJSDataObject(jsonObj, "bVal")
        League.UseOutsideRookies = bAllowCBLink
        webui.html("#ddscblink", "N/A")
        If bAllowCBLink = False Then
            League.SetDDSCBPath("none")
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' An empty result from the file prompt, such as a cancel, turns off outside rookies, stores
    ''' "none" and resets the label. Otherwise the last four characters (the ".cbb" extension) are
    ''' dropped and a backslash is added. For example, "C:\saves\MyLeague.cbb" is stored as
    ''' "C:\saves\MyLeague\". A successful pick does not change UseOutsideRookies. The function
    ''' returns the stored folder path, or an empty string on cancel.
    ''' </summary>
    Public Function loadChangeLink(webui As WebUI, jsonObj As Object)
        Dim sDisk As String
        Dim sCBBPath As String
        Dim sPath As String

        sDisk = webui.OS.promptForFile("Select A DDS:CB File",
                                       "DDS:CB Files", "*.cbb", "C:\Example Games\DDSCB2021\app\disk\saves\")

        If sDisk = "" Then
            sCBBPath = sDisk
            League.UseOutsideRookies = False
            League.SetDDSCBPath("none")
            webui.html("#ddscblink", "N/A")
        Else
            sCBBPath = sDisk.Substring(0, sDisk.Length - 4) & "\"
            League.SetDDSCBPath(sCBBPath)
            ' The label is read back through GetDDSCBPath rather than built from sCBBPath, so it
            ' shows what League actually stored.
            sPath = League.GetDDSCBPath()
            sPath = sPath.Replace("\", "/")
            webui.html("#ddscblink", sPath)
        End If

        Return sCBBPath
    End Function

End Class
