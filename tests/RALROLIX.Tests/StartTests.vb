''' <summary>The start: splash, then the main menu, whose licence check refuses and says why.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartEndsAtTheLicenceCheckWithTheRefusalShown()
        Dim psi As New Diagnostics.ProcessStartInfo("mono", "RALROLIX.exe") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False,
            .RedirectStandardInput = True, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Diagnostics.Process.Start(psi)
            p.StandardInput.Close()
            Dim sOut As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(0, p.ExitCode)
            Assert.Contains("=== page splash.html", sOut)
            Assert.Contains("dialog [QLM]", sOut)
            Assert.Contains("Settings file not found", sOut)
        End Using
    End Sub

End Class
