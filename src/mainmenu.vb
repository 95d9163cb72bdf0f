' Runs the main menu page. On load it opens the global default and player-creation databases and
' reads the last save path from the game settings database to label the continue button. It then
' gates startup through Steam when the Steam install file is present, and otherwise through the
' QLM license validator held in lv. The load* functions are called from the page. Each one moves
' to another page, opens a file dialog on the UI thread, or copies save files into the saves
' folder. Every path that loads a league clears the in-memory structures first and then reads the
' binary save.
Imports System.Runtime.InteropServices
Imports ElectricUI
Imports System.IO
Imports System.Data.SQLite
Imports Steamworks
Imports System.Reflection
Imports QlmLicenseLib
Imports RALROLIX.QLM

''' <summary>
''' Page handler for the main menu; the background image comes from GetBackgroundURL through
''' ICustomPageBackground.
''' </summary>
Public Class mainmenu
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Created once in the constructor and shared by LicenseCheck and DisplayLicenseForm, so
    ''' validation and the wizard both work against the same settingsFile.
    ''' </summary>
    Protected lv As LicenseValidator
    ''' <summary>
    ''' Full path of the license wizard settings XML, built from the directory of the executing
    ''' assembly, so it follows the install folder rather than the current working directory.
    ''' </summary>
    Private settingsFile As String
    ''' <summary>
    ''' Save path read from column index 1 of the Settings table; OnLoadEnd and loadContinueGame
    ''' each overwrite it on every row they read.
    ''' </summary>
    Private strLastSave As String

    Public Sub New()
        ' Settings file of the License Wizard
        Dim Path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' The settings file is expected beside the executable; both the validator and the wizard
        ' command line receive this same path.
        settingsFile = System.IO.Path.Combine((Path), "Draft Day Sports_ Pro Basketball 2022 11.0.lw.xml")

        ' Create instance of License Validator
        lv = New LicenseValidator(settingsFile)

        ' Custom data values are set on the validator here, before any validation call in
        ' LicenseCheck.
        lv.CustomData1 = "VB.NET"
        lv.CustomData2 = "Desktop"
        lv.CustomData3 = "RALROLIX"
    End Sub
    ''' <summary>
    ''' Validates the license at startup. If validation fails or reports a changed license, it shows
    ''' the wizard and validates exactly once more, ending the process if that also fails. A passing
    ''' license with the feature tested below enabled sets g_IsDemo; nothing here ever sets it back
    ''' to False.
    ''' </summary>
    Private Sub LicenseCheck()
        Dim LicenseChanged As Boolean = False
        Dim LVError As String = String.Empty

        Dim flOption As ELicenseBinding = CType(0, ELicenseBinding)
        ' LicenseChanged and LVError are filled by reference; LVError is not read afterwards.
        Dim RetVal As Boolean = lv.ValidateLicenseAtStartup(flOption, LicenseChanged, LVError)
        If LicenseChanged = True Or RetVal = False Then
            ' Display License wizard to activate license
            Dim dlgResult As Integer
            dlgResult = DisplayLicenseForm()
            ' DisplayLicenseForm returns 4 only when the settings file fails validation. After
            ' launching the wizard it returns the Integer default 0, so control falls through to
            ' the second validation.
            If dlgResult = 4 Then
                Environment.Exit(0)
            End If
            ' The second validation reads the license state left by the wizard. There is no
            ' further retry, so a failure here exits with code 0.
            RetVal = lv.ValidateLicenseAtStartup(flOption, LicenseChanged, LVError)
            If RetVal = False Then
                Environment.Exit(0)
            Else
                ' The same feature test as in the ElseIf branch, so a license activated through
                ' the wizard gets the same demo handling as one that was already valid.
                If (lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1)) Then
                    g_IsDemo = True
                End If
            End If
        ElseIf RetVal = True Then
            ' Check feature settings
            If (lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1)) Then
                g_IsDemo = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates the settings file before launching anything. On failure it shows the QLM message
    ''' and returns 4; otherwise it starts the wizard executable from the application folder.
    ''' </summary>
    Private Function DisplayLicenseForm() As Integer
        Dim dlgResult As Integer
        Dim failMessage As String = String.Empty
        If lv.QlmLicenseObject.ValidateSettingsFile(settingsFile, failMessage) = False Then
            MessageBox.Show(Me, failMessage, "QLM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dlgResult = 4
        Else
            ' Pass the settings file to QLM Wizard
            Dim lData As String = String.Format("/settings ""{0}"" ", settingsFile)

            lv.QlmLicenseObject.LaunchProcess(My.Application.Info.DirectoryPath + "\QlmLicenseWizard.exe", lData, 1, True)
        End If
        Return dlgResult
    End Function
    ''' <summary>
    ''' Nothing runs at load start; all setup waits for OnLoadEnd, which writes into the page's
    ''' #lastsave element.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Opens the global databases, labels the continue button from the stored save path, then
    ''' chooses between the Steam check and the license check.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Connect to default database
        g_defaultDB = New Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/data/default.db", True, False)
        ' Both global database handles are assigned again every time this page finishes loading,
        ' replacing any earlier instances.
        g_playercreationDB = New Au.DataAccess.SQLite(My.Application.Info.DirectoryPath & "/app/data/playercreation.db", True, False)

        ' Show the last saved game
        Dim dbConD As String = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim cmd As New SQLiteCommand
        ' All columns are selected and column index 1 is read as the save path; the update
        ' statements in loadLoadGame and loadUpdateMP write the chosen path into LastSave.
        cmd.CommandText = "Select * From Settings"
        cmd.Connection = New SQLiteConnection(dbConD)
        cmd.Connection.Open()
        Dim objReader As SQLiteDataReader = cmd.ExecuteReader()
        ' Each row rewrites #lastsave, so with several rows the last one read decides the label;
        ' an empty table leaves the label as the page has it.
        If objReader.HasRows Then
            Do While (objReader.Read())
                strLastSave = CStr(objReader(1))
                If fileExists(strLastSave) Then
                    ' The label shows only the file name, upper-cased. For example,
                    ' "C:\Saves\MyLeague.pbb" gives LastIndexOf 8, so the text is "MYLEAGUE.PBB"
                    ' and the button reads "CONTINUE GAME [MYLEAGUE.PBB]". A path with no
                    ' backslash gives -1 + 1 = 0 and keeps the whole string.
                    webui.html("#lastsave", "<b>CONTINUE</b> GAME" & " [" & UCase(strLastSave.Substring(strLastSave.LastIndexOf("\") + 1)) & "]" & "</font>", False)
                Else
                    ' A stored path whose file no longer exists shows a gray label with no file
                    ' name instead.
                    webui.html("#lastsave", "<font color='gray' face='Sessions' style='letter-spacing:2px'>CONTINUE GAME" & " [NO SAVE GAME TO LOAD]" & "</font>", False)
                End If
            Loop
        End If

        ' The reader is closed before its connection, and the command is disposed last.
        objReader.Close()
        cmd.Connection.Close()
        cmd.Dispose()

        webui.setCenterWindowRegion(" ")


        ' Check for steam login
        If fileExists(My.Application.Info.DirectoryPath + "/1819870_install.vdf") Then

            ' The presence of the Steam install file selects the Steam path; the page's license
            ' control is hidden through JavaScript because the license check is skipped on this
            ' path.
            webui.executeJavaScript("vbHideLicense()")
            ' SteamUnload is set to True before any Steam call and is cleared only once the
            ' subscription check passes.
            SteamUnload = True
            ' RestartAppIfNecessary returns True when Steam must relaunch the game itself.
            ' Application.Exit requests shutdown without leaving this method, so the lines after
            ' it still run.
            If SteamAPI.RestartAppIfNecessary(New AppId_t(1819870)) Then Application.Exit()

            If SteamAPI.Init() Then
                ' A failed Init or a failed subscription check both request application exit.
                If SteamApps.BIsSubscribedApp(New AppId_t(1819870)) Then
                    SteamUnload = False
                Else
                    Application.Exit()
                End If
            Else
                Application.Exit()
            End If

        Else
            ' Without the Steam install file, LicenseCheck runs and may end the process through
            ' Environment.Exit.
            LicenseCheck()
        End If


    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    'Implementation of ICustomPageBackground interface. 
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/mainmenu/mainmenu.png"
    End Function

    Public Function loadCreateNew(webui As WebUI, jsonObj As Object)
        ' Moves straight to the new-league page without touching the loaded data.
        webui.GoToPage("create.html", True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user pick a save, records it as LastSave, loads it and moves to loadleague.html;
    ''' the dialog and all work after it run inside runOnUIThread.
    ''' </summary>
    Public Function loadLoadGame(webui As WebUI, jsonObj As Object)
        Dim ofd As New OpenFileDialog
        Dim result As Integer
        Dim openFile As String
        webui.runOnUIThread(Sub()
                                ofd.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves"
                                ofd.Title = "Available Saved Games"
                                ofd.Filter = "DDSPB22 Saves|*.pbb"
                                result = ofd.ShowDialog()
                                ' 2 is DialogResult.Cancel; cancelling leaves the settings and the
                                ' in-memory data unchanged.
                                If result = 2 Then
                                    Exit Sub
                                Else
                                    openFile = ofd.FileName
                                    Dim dbConD As String = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
                                    Dim cmdD As New SQLiteCommand
                                    cmdD.Connection = New SQLiteConnection(dbConD)
                                    Try
                                        cmdD.Connection.Open()
                                        ' The UPDATE has no WHERE clause, so every Settings row
                                        ' receives the new path, which keeps the row-by-row read
                                        ' in OnLoadEnd consistent.
                                        cmdD.CommandText = "UPDATE Settings SET LastSave = @LastSave"
                                        cmdD.Parameters.AddWithValue("@LastSave", openFile)
                                        cmdD.ExecuteNonQuery()
                                    Finally
                                        ' Finally closes and disposes the connection even when the
                                        ' update throws, before any loading starts.
                                        cmdD.Connection.Close()
                                        cmdD.Dispose()
                                    End Try

                                    ' Clears the in-memory league before the chosen file is read,
                                    ' the same order used by every load path in this class.
                                    CleanStructure()
                                    LoadGameBinary(openFile)

                                    webui.GoToPage("loadleague.html", True)
                                End If
                            End Sub)

        Return Nothing
    End Function

    ''' <summary>
    ''' Reloads the save recorded in Settings if its file still exists. bolFound reflects only the
    ''' last row read, and an empty table leaves it False, so nothing loads and the page stays put.
    ''' </summary>
    Public Function loadContinueGame(webui As WebUI, jsonObj As Object)
        Dim bolFound As Boolean
        Dim dbConD As String = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim cmd As New SQLiteCommand
        cmd.CommandText = "Select * From Settings"
        cmd.Connection = New SQLiteConnection(dbConD)
        cmd.Connection.Open()
        Dim objReader As SQLiteDataReader = cmd.ExecuteReader()
        If objReader.HasRows Then
            Do While (objReader.Read())
                strLastSave = CStr(objReader(1))
                If fileExists(strLastSave) Then
                    bolFound = True
                Else
                    bolFound = False
                End If
            Loop
        Else
            bolFound = False
        End If
        objReader.Close()
        cmd.Connection.Close()
        cmd.Dispose()
        If bolFound Then
            ' Any existing working.pbb is deleted before loading; loadUpdateMP and loadRestore do
            ' the same.
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb") Then
                Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb")
            End If

            CleanStructure()
            LoadGameBinary(strLastSave)

            webui.GoToPage("loadleague.html", True)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Imports a save from the previous edition. The start folder comes from replacing every "2022"
    ''' in the install path with "2021", for example "D:\Game 2022" becomes "D:\Game 2021". The save
    ''' is copied into this install's saves folder and then loaded through modBinary21.
    ''' </summary>
    Public Function loadImport(webui As WebUI, jsonObj As Object)
        Dim strDir As String
        Dim ofd As New OpenFileDialog
        Dim result As Integer
        Dim openFile As String
        Dim openFolder As String
        Dim ext, name As String
        Dim load21 As String
        webui.runOnUIThread(Sub()
                                strDir = My.Application.Info.DirectoryPath
                                strDir = strDir.Replace("2022", "2021")

                                ofd.InitialDirectory = strDir & "\app\disk\saves"
                                ofd.Title = "Available Saved Games"
                                ofd.Filter = "DDSPB21 Saves|*.pbb"
                                result = ofd.ShowDialog()
                                If result = 2 Then
                                    Exit Sub
                                Else
                                    ' The league name is the picked file name without its
                                    ' extension, so "MyLeague.pbb" gives "MyLeague", which names
                                    ' both the copied .pbb and its folder.
                                    openFile = Path.GetFileNameWithoutExtension(ofd.SafeFileName)
                                    FileCopy(ofd.FileName, My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile & ".pbb")
                                    ' Dir with FileAttribute.Directory returns "" when the folder
                                    ' is missing, and only then is the folder created, because
                                    ' FileCopy creates no folders.
                                    If Dir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile, FileAttribute.Directory) = "" Then
                                        MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile)
                                    End If

                                    ' career.pbb must sit in a folder named after the league
                                    ' beside the picked file; FileCopy throws if it is not there.
                                    FileCopy(Path.GetDirectoryName(ofd.FileName) & "\" & openFile & "\career.pbb", My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile + "\career.pbb")

                                    ext = "*.coa"
                                    openFolder = Path.GetDirectoryName(ofd.FileName) & "\" & openFile & "\"
                                    ' Dir is called once with the pattern and then with no
                                    ' arguments until it returns "", which visits every .coa file
                                    ' in the source league folder.
                                    name = Dir(openFolder + ext)        ' Retrieve the first entry.
                                    Do While name <> ""                 ' Start the loop.
                                        FileCopy(openFolder + name, My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile & "\" & name)
                                        name = Dir()
                                    Loop


                                    ' The league is loaded from the original file in the older
                                    ' install, not from the copy just made.
                                    load21 = ofd.FileName
                                    modBinary21.CleanStructure21()
                                    modBinary21.LoadGameBinary21(load21)
                                    webui.GoToPage("loadleague.html", True)
                                End If
                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the matchup maker only when historical.db exists in setup_files; otherwise a toast
    ''' message is shown.
    ''' </summary>
    Function loadMM(webui As WebUI, jsonObj As Object)
        Dim bolFound As Boolean
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db") Then
            bolFound = True
        Else
            bolFound = False
        End If

        If bolFound Then
            webui.GoToPage("matchupmaker.html", True)
        Else
            g_webUI.executeJavaScript("_e.include.msgboxToast('You need to have a historical.db file located in your DDSPB22/app/disk/setup_files folder - please see our mod section of our forum for more information')")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same historical.db check as loadMM, leading to the tournament setup page instead.
    ''' </summary>
    Function loadTM(webui As WebUI, jsonObj As Object)

        Dim bolFound As Boolean
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/setup_files/historical.db") Then
            bolFound = True
        Else
            bolFound = False
        End If

        If bolFound Then
            webui.GoToPage("tournamentmakersetup.html", True)
        Else
            g_webUI.executeJavaScript("_e.include.msgboxToast('You need to have a historical.db file located in your DDSPB22/app/disk/setup_files folder - please see our mod section of our forum for more information')")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads a save to test whether it is a multiplayer league. If it is, three downloads run, the
    ''' globals are cleared, the path is stored as LastSave and the file is loaded again. If it is
    ''' not, the globals are cleared and nothing is stored.
    ''' </summary>
    Public Function loadUpdateMP(webui As WebUI, jsonObj As Object)
        Dim ofd As New OpenFileDialog
        Dim result As Integer
        Dim openFile As String
        ' working.pbb is deleted before the dialog opens, so it is removed even when the user
        ' cancels.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb") Then
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb")
        End If
        webui.runOnUIThread(Sub()
                                ofd.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves"
                                ofd.Title = "Available Saved Games"
                                ofd.Filter = "DDSPB22 Saves|*.pbb"
                                result = ofd.ShowDialog()
                                If result = 2 Then
                                    Exit Sub
                                Else
                                    openFile = ofd.FileName

                                    CleanStructure()
                                    LoadGameBinary(openFile)

                                    ' IsMPLeague can only be read after LoadGameBinary has filled
                                    ' League from the chosen file.
                                    If League.IsMPLeague Then
                                        g_webUI.executeJavaScript("_e.include.msgbox4Toast('Your files are downloading and you will be taken to login when complete!')")
                                        DownloadGameFiles(1)
                                        DownloadGameFiles(2)
                                        DownloadGameFiles(3)

                                        ' Every global collection is set to Nothing so that the
                                        ' reload after the downloads starts from an empty state.
                                        Config = Nothing
                                        PlayerList = Nothing
                                        NonPlayerList = Nothing
                                        TeamList = Nothing
                                        SummerTeamList = Nothing
                                        CurrentStatsList = Nothing
                                        DLeagueStatsList = Nothing
                                        PlayoffStatsList = Nothing
                                        InjuryList = Nothing
                                        ' ScheduleList is cleared from index 1 to 365 only; index
                                        ' 0 is left as it is.
                                        For i As Integer = 1 To 365
                                            ScheduleList(i) = Nothing
                                        Next
                                        League = Nothing
                                        TeamStatsList = Nothing
                                        TransactionList = Nothing
                                        CollegeList = Nothing
                                        CountryList = Nothing
                                        SuggestionList = Nothing
                                        AwardList = Nothing
                                        RookieList = Nothing
                                        FAList = Nothing
                                        TeamGameRecordList = Nothing
                                        TeamSeasonRecordList = Nothing
                                        TeamCareerRecordList = Nothing
                                        LeagueGameRecordList = Nothing
                                        LeagueSeasonRecordList = Nothing
                                        LeagueCareerRecordList = Nothing
                                        UniqueList = Nothing
                                        UserLoaded = Nothing

                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb") Then
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb")
                                        End If
                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa") Then
                                            ' Kill with a wildcard deletes every .coa file in the
                                            ' saves root.
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa")
                                        End If

                                        Dim dbConD As String = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
                                        Dim cmdD As New SQLiteCommand
                                        cmdD.Connection = New SQLiteConnection(dbConD)
                                        Try
                                            cmdD.Connection.Open()
                                            cmdD.CommandText = "UPDATE Settings SET LastSave = @LastSave"
                                            cmdD.Parameters.AddWithValue("@LastSave", openFile)
                                            cmdD.ExecuteNonQuery()
                                        Finally
                                            cmdD.Connection.Close()
                                            cmdD.Dispose()
                                        End Try

                                        ' The league is read a second time from the same file
                                        ' after the downloads, so League and the lists are rebuilt
                                        ' from it before the page changes.
                                        CleanStructure()
                                        LoadGameBinary(openFile)


                                        webui.GoToPage("html/loadleague.html", True)
                                    Else
                                        ' For a non-multiplayer save the data is still cleared, so
                                        ' no league stays loaded, and LastSave is left unchanged.
                                        g_webUI.executeJavaScript("_e.include.msgboxToast('This is not a multiplayer league')")

                                        Config = Nothing
                                        PlayerList = Nothing
                                        NonPlayerList = Nothing
                                        TeamList = Nothing
                                        SummerTeamList = Nothing
                                        CurrentStatsList = Nothing
                                        DLeagueStatsList = Nothing
                                        PlayoffStatsList = Nothing
                                        InjuryList = Nothing
                                        For i As Integer = 1 To 365
                                            ScheduleList(i) = Nothing
                                        Next
                                        League = Nothing
                                        TeamStatsList = Nothing
                                        TransactionList = Nothing
                                        CollegeList = Nothing
                                        CountryList = Nothing
                                        SuggestionList = Nothing
                                        AwardList = Nothing
                                        RookieList = Nothing
                                        FAList = Nothing
                                        TeamGameRecordList = Nothing
                                        TeamSeasonRecordList = Nothing
                                        TeamCareerRecordList = Nothing
                                        LeagueGameRecordList = Nothing
                                        LeagueSeasonRecordList = Nothing
                                        LeagueCareerRecordList = Nothing
                                        UniqueList = Nothing
                                        UserLoaded = Nothing

                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb") Then
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb")
                                        End If
                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa") Then
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa")
                                        End If
                                    End If
                                End If

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies a backup league back into the saves folder without loading it; the user opens it
    ''' afterwards through the normal load.
    ''' </summary>
    Public Function loadRestore(webui As WebUI, jsonObj As Object)
        Dim ofd As New OpenFileDialog
        Dim result As Integer
        Dim openFile As String
        Dim openFolder As String
        Dim ext, name As String
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb") Then
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.pbb")
        End If
        webui.runOnUIThread(Sub()
                                ofd.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves\backups"
                                ofd.Title = "Available Backups"
                                ofd.Filter = "DDSPB22 Backups|*.pbb"
                                result = ofd.ShowDialog()
                                If result = 2 Then
                                    Exit Sub
                                Else
                                    ' career.pbb is refused because the league name is taken from
                                    ' the picked file name and would point at the wrong folder.
                                    If ofd.SafeFileName = "career.pbb" Then
                                        g_webUI.executeJavaScript("_e.include.msgboxToast('Do not select the career.pbb file - please choose the .pbb file of the league name')")
                                        Exit Sub
                                    Else
                                        openFile = Path.GetFileNameWithoutExtension(ofd.SafeFileName)

                                        FileCopy(ofd.FileName, My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile & ".pbb")

                                        ' Backups follow the layout backups\<name>.pbb plus
                                        ' backups\<name>\career.pbb. The folder saves\<name> is
                                        ' created first, since FileCopy creates no folders.
                                        Directory.CreateDirectory(My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile)
                                        ' career.pbb is always taken from backups\<name>\ under
                                        ' this install, whatever folder the dialog was browsed to.
                                        FileCopy(My.Application.Info.DirectoryPath & "/app/disk/saves/backups/" & openFile & "/career.pbb", My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile + "/career.pbb")

                                        ext = "*.pbb"
                                        openFolder = My.Application.Info.DirectoryPath & "/app/disk/saves/backups/" & openFile & "/"
                                        ' The Dir loop copies every .pbb file in the backup league
                                        ' folder, including career.pbb again; FileCopy overwrites
                                        ' the earlier copy.
                                        name = Dir(openFolder + ext)        ' Retrieve the first entry.
                                        Do While name <> ""                 ' Start the loop.
                                            FileCopy(openFolder + name, My.Application.Info.DirectoryPath & "/app/disk/saves/" & openFile + "/" + name)
                                            name = Dir()
                                        Loop

                                        g_webUI.executeJavaScript("_e.include.msgbox2Toast('Backup Restored')")
                                    End If
                                End If
                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Steam runs never open the wizard, and the value returned by DisplayLicenseForm is ignored
    ''' here.
    ''' </summary>
    Public Function loadLicense(webui As WebUI, jsonObj As Object)

        ' Only show license if not in steam
        If Not g_webUI.UsingSteam Then
            DisplayLicenseForm()
        End If

        Return Nothing
    End Function

    Function loadEditDB(webui As WebUI, jsonObj As Object)
        webui.GoToPage("editdatabase.html", True)
        Return Nothing
    End Function

    Function loadExit(webui As WebUI, jsonObj As Object)
        ' Only sets the global ExitSkip flag; nothing in this method closes the window.
        ExitSkip = True
        Return Nothing
    End Function
End Class
