''' <summary>
''' Sounds through the page host's player (g_webUI.Audio), whose paths start in app\sound. The
''' callers name them from the program folder ("app\sound\email.wav").
''' </summary>
Module modAudio
    Public Sub PlayNonLoopSound(ByVal sFile As String)
        g_webUI.Audio.play(SoundPath(sFile), False)
    End Sub

    ''' <summary>
    ''' Stops every sound the page is playing.
    ''' </summary>
    Public Sub StopAllSounds()
        g_webUI.executeJavaScript("document.querySelectorAll('audio').forEach(function(a){a.pause();a.currentTime=0;});")
    End Sub

    ''' <summary>
    ''' Stops the looping sounds (the arena ambience) and lets the others finish.
    ''' </summary>
    Public Sub StopAllLoopSounds()
        g_webUI.executeJavaScript("document.querySelectorAll('audio').forEach(function(a){if(a.loop){a.pause();a.currentTime=0;}});")
    End Sub

    Private Function SoundPath(ByVal sFile As String) As String
        Dim sPath As String = sFile.Replace("/", "\")
        If sPath.StartsWith("app\sound\", StringComparison.OrdinalIgnoreCase) Then sPath = sPath.Substring(10)
        Return sPath
    End Function
End Module
