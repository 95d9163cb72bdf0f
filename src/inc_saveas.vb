Imports ElectricUI

Public Class inc_saveas
    Implements ElectricUI.IPageIncludeHandler
    Private Class ValidationResponse
        Public ok As Boolean = False
        Public retry As Boolean = False
        Public msg As String = ""
    End Class

    ''' <summary>The event is fired at an early stage. It allows the include-handler to customize the URL (path and query strings) before it gets queued. Note that no ActiveX-Includes are possible at this stage.</summary>
    Public Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart
    End Sub

    ''' <summary>The JavaScript context was created. At this stage the page is about to display. Note that no ActiveX-Includes are possible at this stage.</summary>
    Public Sub JavaScriptContextCreated(webui As ElectricUI.WebUI) Implements ElectricUI.IPageIncludeHandler.JavaScriptContextCreated

    End Sub
    ''' <summary>
    ''' Returns a ValidationResponse for the JavaScript callback. An empty name gives ok False with
    ''' no retry. Declining to overwrite gives ok True with retry True, so the caller must check
    ''' retry as well as ok.
    ''' </summary>
    Public Function validate(fileName As String)
        Dim retobj As New ValidationResponse
        If fileName.Length = 0 Then
            'return an error
            retobj.ok = False
            retobj.msg = "Please enter a file name."

        ElseIf ModGlobals.fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & fileName & ".pbb") Then
            'file exists ask if want to overwrite
            Dim iAns As Integer
            ' This blocks in a native dialog until the player answers. Yes keeps ok True so the
            ' existing save file is overwritten.
            iAns = MsgBox("You already have a file with this name. Are you sure you want to overwrite?", vbQuestion + vbYesNo, "Draft Day Sports: Pro Basketball 2022")
            If iAns = vbYes Then
                retobj.ok = True

            Else
                retobj.ok = True
                retobj.retry = True
                retobj.msg = "Please try another name."
            End If
        Else
            'file is free 
            retobj.ok = True
        End If

        'signal to call retry to call this method again with new input
        Return retobj 'javascript object is passed to callback 

    End Function
    ''' <summary>
    ''' Writes the current league under sFile. The per-save folder, the backup folder and the
    ''' last-save setting must all follow the new name.
    ''' </summary>
    Public Function doSave(sFile As String)
        Dim sFileDB As String = My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & ".pbb"
        ModGlobals.InProcessSaving = True
        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups", vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups")
        End If
        Dim sFiles As String
        Dim sTeamPath As String
        Dim sCOAFile As String
        ' The per-save folder is seeded only the first time a name is used. Its .coa files and
        ' career.pbb are copied from the folder of the save currently loaded.
        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile, vbDirectory) = "" Then
            'save dir does not exist so lets create it
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile)
            'copy over all coa files we know that the file with the same name will exist in the save dir and we want it
            sFiles = "*.coa"
            sTeamPath = My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName(0) & "\"
            ' Dir() with no argument continues this same pattern. Any other Dir$ call inside the
            ' loop would restart the enumeration.
            sCOAFile = Dir$(sTeamPath & sFiles, vbNormal)   ' Get first entry.
            Do While sCOAFile <> ""
                FileCopy(sTeamPath & sCOAFile, My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & "\" & sCOAFile)

                sCOAFile = Dir()
            Loop
            FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName(0) & "\career.pbb", My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & "\career.pbb")
        End If


        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile, vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile)
        Else
            ' Clears the old backup so that no stale .coa files stay next to the new copies.
            If ModGlobals.fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\" & "*.coa") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\" & "*.coa")
            End If
            If ModGlobals.fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\" & "*.pbb") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\" & "*.pbb")
            End If
        End If
        ' This copies the .pbb still on disk under the current name, before StoreBinary writes the
        ' new one. The backup therefore holds the previous saved state.
        FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName(0) & ".pbb", My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\" & sFile & ".pbb")
        FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName(0) & "\career.pbb", My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\career.pbb")
        sFiles = "*.coa"
        sTeamPath = My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName(0) & "\"
        sCOAFile = Dir$(sTeamPath & sFiles, vbNormal)   ' Get first entry.
        Do While sCOAFile <> ""
            FileCopy(sTeamPath & sCOAFile, My.Application.Info.DirectoryPath & "\app\disk\saves\" & "backups\" & sFile & "\" & sCOAFile)

            sCOAFile = Dir()
        Loop
        ' Must run before the LastSave update below, because that path is built from
        ' GetSaveName(0).
        ModGlobals.League.SetSaveName(sFile, 0)

        Call modBinary.StoreBinary(sFileDB)
        ModGlobals.IsSaved = True
        ModGlobals.InProcessSaving = False
        'set last successful save	
        Dim DB_CS As String = "Data Source=" + My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim c As New SQLite.SQLiteCommand
        c.Connection = New SQLite.SQLiteConnection(DB_CS)

        Try
            c.Connection.Open()

            ' There is no WHERE clause, so every row of Settings gets the new path.
            c.CommandText = "UPDATE Settings SET LastSave = @LastSave"
            c.Parameters.AddWithValue("@LastSave", My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName(0) & ".pbb")
            c.ExecuteNonQuery()
        Finally
            c.Connection.Close()
            c.Dispose()
        End Try

        Return Nothing
    End Function
    ''' <summary>The include is fully loaded. Initialize widget event handlers and show stuff here.</summary>
    Private Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd

    End Sub
    ''' <summary>Gets called if the webui page closes down (or you navigate to another page). Usefull for stopping of a running thread, or for cleanup work.</summary>
    Private Sub CloseDown(webui As ElectricUI.WebUI) Implements ElectricUI.IPageIncludeHandler.CloseDown

    End Sub
End Class
