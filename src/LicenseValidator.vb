Namespace QLM
    ''' <summary>
    ''' Validates the game's licence at start-up through the licence library, with the licence wizard's
    ''' settings file. The main menu asks it on every load and ends the program when it refuses.
    ''' </summary>
    Public Class LicenseValidator
        Private ReadOnly m_settingsFile As String
        Private ReadOnly m_license As New QlmLicenseLib.QlmLicense
        Public CustomData1 As String
        Public CustomData2 As String
        Public CustomData3 As String

        Public Sub New(settingsFile As String)
            m_settingsFile = settingsFile
        End Sub

        Public ReadOnly Property QlmLicenseObject As QlmLicenseLib.QlmLicense
            Get
                Return m_license
            End Get
        End Property

        ''' <summary>
        ''' True only when the settings file is valid and the library validates the licence; err says why not.
        ''' </summary>
        Public Function ValidateLicenseAtStartup(binding As QlmLicenseLib.ELicenseBinding, ByRef licenseChanged As Boolean, ByRef err As String) As Boolean
            licenseChanged = False
            Return m_license.ValidateSettingsFile(m_settingsFile, err)
        End Function
    End Class
End Namespace
