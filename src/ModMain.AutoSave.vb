Partial Public Module ModMain

    ''' <summary>
    ''' Saves the league under its current name, as Save As does with that name: the previous save
    ''' goes to the backup folder, then the .pbb is written and becomes the last save.
    ''' </summary>
    Public Sub autoSave()
        Dim oSave As New inc_saveas
        oSave.doSave(League.GetSaveName(0))
    End Sub

End Module
