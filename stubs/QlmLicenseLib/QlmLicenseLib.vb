' Stand-in for the QLM licence library. It ALWAYS refuses: no key validates, no feature is enabled,
' no settings file passes and no licence process is launched.
Namespace QlmLicenseLib

    Public Enum ELicenseBinding
        UserDefined = 0
    End Enum

    Public Class QlmLicense
        Public Function IsFeatureEnabledEx(featureSet As Integer, feature As Integer) As Boolean
            Return False
        End Function

        ''' <summary>Always False; err says why (missing/unreadable file, or no licence library).</summary>
        Public Function ValidateSettingsFile(settingsFile As String, ByRef errorMessage As String) As Boolean
            If String.IsNullOrEmpty(settingsFile) OrElse Not IO.File.Exists(settingsFile) Then
                errorMessage = "Settings file not found: " & settingsFile
                Return False
            End If
            Try
                IO.File.ReadAllText(settingsFile)
            Catch ex As Exception
                errorMessage = "Settings file unreadable: " & ex.Message
                Return False
            End Try
            errorMessage = "No licence library is available."
            Return False
        End Function

        ''' <summary>Starts nothing.</summary>
        Public Function LaunchProcess(exe As String, args As String, wait As Boolean, elevated As Boolean) As Boolean
            Console.WriteLine("licence: not launching " & exe)
            Return False
        End Function
    End Class

End Namespace
