Option Strict Off
Option Explicit On
''' <summary>
''' The import of the previous edition's saves (mainmenu.loadImport). The import first copies the
''' old save and its folder's databases into this edition's saves folder, then reads the old file
''' with the same record layout as this edition's saves.
''' </summary>
Module modBinary21

    Public Sub CleanStructure21()
        CleanStructure()
    End Sub

    Public Sub LoadGameBinary21(ByVal sFile As String)
        LoadGameBinary(sFile)
    End Sub

End Module
