Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' The engine of the game being simmed, the league shown (iLG), the wait flag of the result
    ''' pause, the game count and progress of a sim run, and the schedule slot of the game played.
    ''' </summary>
    Private SimGame As CSimEngine
    Private iLgLoaded As Integer
    Private SimProceed As Boolean
    Private iProgress2 As Integer
    Private iIncrements2 As Integer
    Private GamePosition As Integer

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ReDim iGames(16)
        intCurrentDay = League.GameDate
        webui.setRightWindowRegion(GetToday())
    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Sims iDays days (at least 1) from today: RunSim plays each day and CheckEndSimDay moves the
    ''' date on. The run ends at its own stops (a game a human watches, injuries, e-mails, day 353,
    ''' the demo limit), when the days are used up or when the date leaves the play/sim days.
    ''' </summary>
    Public Function loadSimDays(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iDays As Integer = CInt(Val(HelperLib.getValueFromJSDataObject(jsonObj, "iDays", 1) & ""))

        If Not GetPlaySim() Or (League.IsMPLeague And UserLoaded > 0) Then Return Nothing
        If iDays < 1 Then iDays = 1

        DaysToSim = iDays
        intDay4Sim = League.GameDate
        intCurrentDay = intDay4Sim
        g_iStartSim = 0
        bKillSim = False
        bStopForPlay = False
        bInjuryStop = League.StopOnInjury
        bEmailStop = League.StopOnEmail
        webui.setVisible("#btncancelsim", True)

        Do
            RunSim(webui)
        Loop Until bKillSim Or bStopForPlay Or DaysToSim <= 0 Or Not GetPlaySim()

        If Not bStopForPlay Then
            webui.setVisible("#btncancelsim", False)
            webui.GoToPage("dayschedule.html", True)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' During the playoffs of the league shown (league 1 from day 297, the development league from
    ''' 306) lists its playoff teams by conference and seed with their series record (#playoffs);
    ''' otherwise the area is emptied.
    ''' </summary>
    Private Sub ShowPlayoffs(webui As WebUI)
        Dim sHTML As New System.Text.StringBuilder
        Dim iConf As Integer, iSeed As Integer, t As Integer
        Dim iFirst As Integer, iLast As Integer

        If iLgLoaded = 1 And League.GameDate >= 297 Then
            iFirst = 1
            iLast = League.NumTeams
        ElseIf iLgLoaded = 2 And League.GameDate >= 306 And TeamList.Count >= 64 Then
            iFirst = 33
            iLast = 64
        End If
        If iFirst > 0 And League.GameDate <= 352 Then
            sHTML.Append("<h4 style='color:#F3F4F4'>Playoffs</h4><table class='ui compact inverted table'>")
            For iConf = 1 To 4
                For iSeed = 1 To 100
                    For t = iFirst To iLast
                        If TeamList.Item(t).ConferenceID = iConf And TeamList.Item(t).PlayoffSeed = iSeed Then
                            sHTML.Append("<tr><td>" & If(iSeed > 10, iSeed \ 10, iSeed) & "</td><td>" & TeamList.Item(t).GetCityName & " " & TeamList.Item(t).GetTeamName & "</td><td>" & TeamList.Item(t).PlayoffWins & "-" & TeamList.Item(t).PlayoffLosses & "</td><td>" & If(TeamList.Item(t).StillInPlayoffs, "", "out") & "</td></tr>")
                        End If
                    Next t
                Next iSeed
            Next iConf
            sHTML.Append("</table>")
        End If
        webui.html("#playoffs", sHTML.ToString(), False)
    End Sub

End Class
