' Stand-in for the Steamworks.NET library: answers as a machine where the game is not owned.
' BIsSubscribedApp is False unless a test's own call sets Subscribed.
Namespace Steamworks

    Public Structure AppId_t
        Private ReadOnly m_AppId As UInteger
        Public Sub New(value As UInteger)
            m_AppId = value
        End Sub
    End Structure

    Public NotInheritable Class SteamAPI
        Private Sub New()
        End Sub
        ''' <summary>No Steam client here: never asks for a relaunch.</summary>
        Public Shared Function RestartAppIfNecessary(appId As AppId_t) As Boolean
            Return False
        End Function
        Public Shared Function Init() As Boolean
            Return True
        End Function
    End Class

    Public NotInheritable Class SteamApps
        Private Sub New()
        End Sub
        ''' <summary>Set only by a test's own call; False otherwise (unpaid).</summary>
        Public Shared Subscribed As Boolean = False
        Public Shared Function BIsSubscribedApp(appId As AppId_t) As Boolean
            Return Subscribed
        End Function
    End Class

End Namespace
