Namespace PFG
    Public Class File
        ''' <summary>
        ''' Lets the user pick a file (sFilter as in OpenFileDialog.Filter, "" for every file) and
        ''' returns its full path, or "" when the dialog is cancelled. The dialog runs on the UI
        ''' thread.
        ''' </summary>
        Public Shared Function showFileDialog(ByVal sFilter As String) As String
            Dim sPath As String = ""
            g_webUI.runOnUIThread(Sub()
                                      Using dlg As New OpenFileDialog()
                                          dlg.Title = "Select A File"
                                          If sFilter <> "" Then dlg.Filter = sFilter
                                          If dlg.ShowDialog() <> DialogResult.Cancel Then sPath = dlg.FileName
                                      End Using
                                  End Sub)
            Return sPath
        End Function
    End Class
End Namespace
