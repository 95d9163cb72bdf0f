''' <summary>One quick-start league (Pat Doe, head coach of team 5) that a test class shares.</summary>
Public Class ManagementLeague
    Implements IDisposable

    ''' <summary>
    ''' Builds a save name of "MG" plus the first 8 hex digits of a new GUID, so each fixture gets a
    ''' 10-character name that a leftover save from an earlier run cannot share.
    ''' </summary>
    Public ReadOnly Name As String = "MG" & Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>
    ''' A second random name, used only as the Save As target. Dispose removes it, and its backup
    ''' folder, whether or not that test ran.
    ''' </summary>
    Public ReadOnly SaveAsName As String = "MS" & Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>
    ''' The page host returned by QuickStartLeague. Every test in the class drives this same host,
    ''' so state left by one test is seen by the next.
    ''' </summary>
    Public ReadOnly WebUI As WebUI
    ''' <summary>
    ''' The id of the user who is logged in once the quick start finishes. AsUser logs back in with
    ''' it after commissioner tests switch the session to id 0.
    ''' </summary>
    Public ReadOnly User As Integer

    ''' <summary>
    ''' xUnit builds the fixture once per test class. User must be read straight after
    ''' QuickStartLeague, because later logins overwrite UserLoaded; logging in as the commissioner,
    ''' for example, sets it to 0.
    ''' </summary>
    Public Sub New()
        WebUI = QuickStartLeague(Name)
        User = UserLoaded
    End Sub

    ''' <summary>
    ''' Deletes both save names and the Save As backup folder. The Exists check is needed because
    ''' Directory.Delete throws when the folder is missing, which happens whenever the Save As test
    ''' did not run. The True argument deletes the folder's contents as well.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveSave(Name)
        RemoveSave(SaveAsName)
        If Directory.Exists(Path.Combine(Saves, "backups", SaveAsName)) Then Directory.Delete(Path.Combine(Saves, "backups", SaveAsName), True)
    End Sub

End Class

''' <summary>
''' The pages a user manages the league with, driven through the page host as a user would (go,
''' set, press, call) on a created league: the shell (user menu, side menu, Save As), office, staff,
''' coach hiring, depth chart, strategy, options, help, the commissioner's office and the editors.
''' Each test works on its own team, so the order they run in does not matter.
''' </summary>
<Collection("League")>
Public Class ManagementPagesTests
    Implements IClassFixture(Of ManagementLeague)

    ''' <summary>
    ''' The shared fixture. Tests read its User and SaveAsName and drive its host through the copy
    ''' in webui.
    ''' </summary>
    Private ReadOnly L As ManagementLeague
    Private ReadOnly webui As WebUI

    ''' <summary>
    ''' xUnit makes a new instance of the test class for every test. This constructor therefore
    ''' points the global g_webUI back at this class's host at the start of each test, and the
    ''' handlers that tests call directly share that host.
    ''' </summary>
    Public Sub New(ByVal oLeague As ManagementLeague)
        L = oLeague
        webui = oLeague.WebUI
        g_webUI = webui
    End Sub

    ''' <summary>Runs the host actions in turn and returns what they printed; none may fail or write an element the page lacks.</summary>
    Private Function Act(ParamArray lines() As String) As String
        ' Output from each action is appended in order, so assertions can look for text printed by
        ' any step of the sequence.
        Dim sb As New Text.StringBuilder
        For Each sLine As String In lines
            Dim s As String = webui.Execute(sLine)
            ' Multiline mode makes ^ match at the start of every printed line. Any line that
            ' begins with one of these prefixes fails the test, and the message shows the action
            ' together with its output.
            Assert.False(Regex.IsMatch(s, "^(error|note:|no function|no button|unknown action|cannot open)", RegexOptions.Multiline), sLine & vbLf & s)
            sb.Append(s)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds the exact script line the host prints when a page raises a toast. Tests compare it
    ''' character for character, so the message must match the page's text exactly.
    ''' </summary>
    Private Function Toast(ByVal sMsg As String) As String
        Return "script: _e.include.msgboxToast('" & sMsg & "')"
    End Function

    ''' <summary>
    ''' Logs in as id 0, which LoggingInGoesToTheCommissionersOfficeOrTheUsersTeam shows opens the
    ''' commissioner's office. The login always starts from help.html so it runs from a known page.
    ''' </summary>
    Private Sub AsCommissioner()
        Act("go help.html", "set i1 0", "press Login")
    End Sub

    ''' <summary>
    ''' Logs back in as the fixture's user, the head coach of team 5, again starting from help.html.
    ''' </summary>
    Private Sub AsUser()
        Act("go help.html", "set i1 " & L.User, "press Login")
    End Sub

    ''' <summary>Opens a team page and browses to the team with the side menu (its first call only arms it).</summary>
    Private Function Open(ByVal sPage As String, ByVal iTeam As Integer) As String
        ' i1 is set before both presses, so the second press browses to iTeam. The returned text
        ' holds the output of all four actions, so callers can check the page as it was drawn for
        ' that team.
        Return Act("go " & sPage, "set i1 " & iTeam, "press TeamMenu", "press TeamMenu")
    End Function

    ''' <summary>
    ''' The newest transaction is at Item(Count). Tests check fragments of its action text after a
    ''' staff move.
    ''' </summary>
    Private Function LastTransaction() As String
        Return TransactionList.Item(TransactionList.Count).GetAction
    End Function

#Region "Pages and shell"

    <Fact>
    Public Sub EveryPageOpensWithItsIncludesAndAButtonForEachFunction()
        ' Runs as the user. For each listed page it checks the host banner that names the page and
        ' its handler, and the shared includes: team dropdown, heading and the Save As field.
        AsUser()
        For Each sPage As String In {"office", "staff", "coachFA", "depth", "strategy", "options", "help", "commishoffice", "editcoach", "editplayer"}
            Dim s As String = Act("go " & sPage & ".html")
            Assert.Contains("=== page " & sPage & ".html (handler " & sPage & ")", s)
            Assert.Contains("#ddselectteam:", s)
            Assert.Contains("#topheading:", s)
            Assert.Contains("field saveasname", s)
            ' Uses reflection to find the type RALROLIX.<page> in the assembly that holds office.
            ' Each method whose name starts with "load" and takes exactly two parameters must
            ' appear as a button named after it, minus the prefix. For example, loadChangeBudget
            ' must print "button [n] ChangeBudget". The \b stops a longer button name from
            ' satisfying a shorter one.
            For Each mi In GetType(office).Assembly.GetType("RALROLIX." & sPage).GetMethods().Where(Function(m) m.Name.StartsWith("load") AndAlso m.GetParameters().Length = 2)
                Assert.Matches("button \[\d+\] " & mi.Name.Substring(4) & "\b", s)
            Next
        Next
    End Sub

    <Fact>
    Public Sub LoggingInGoesToTheCommissionersOfficeOrTheUsersTeam()
        AsUser()
        ' Logging in as 0 lands on the commissioner's office and sets UserLoaded to 0, while
        ' LastUser still holds the head coach who was logged in before.
        Assert.Contains("=== page commishoffice.html", Act("set i1 0", "press Login"))
        Assert.Equal(0, UserLoaded)
        Assert.Equal(L.User, LastUser)
        ' Logging in as the user lands on the dashboard and loads team 5, the user's team.
        Assert.Contains("=== page dashboard.html", Act("set i1 " & L.User, "press Login"))
        Assert.Equal(L.User, UserLoaded)
        Assert.Equal(5, League.TeamLoaded)
    End Sub

    <Fact>
    Public Sub OfficeButtonOpensTheUsersOwnOffice()
        ' Starts on team 9's staff page, then checks that Office returns to the user's own office
        ' and reloads team 5 rather than staying on 9.
        AsUser()
        Open("staff.html", 9)
        Dim s As String = Act("press Office")
        Assert.Contains("=== page office.html", s)
        Assert.Equal(5, League.TeamLoaded)
        ' The same button sends the commissioner, id 0, to the commissioner's office instead.
        AsCommissioner()
        Assert.Contains("=== page commishoffice.html", Act("press Office"))
    End Sub

    <Fact>
    Public Sub TradesAreOpenToTheCommissionerButNotToAHeadCoach()
        AsCommissioner()
        ' The commissioner gets "allow":"Y" while trades are enabled, and the press records
        ' "trades" as where the trade page was opened from.
        Assert.Contains("""allow"":""Y""", Act("press Trades"))
        Assert.Equal("trades", TradeCameFrom)
        ' DisableTrades is restored in Finally, so a failed assertion does not leave trades off
        ' for the other tests that share the league.
        League.DisableTrades = True
        Try
            Assert.Contains("""allow"":""N""", Act("press Trades"))
        Finally
            League.DisableTrades = False
        End Try
        AsUser()
        ' The head coach gets "allow":"N" even with trades enabled.
        Assert.Contains("""allow"":""N""", Act("press Trades"))
    End Sub

    <Fact>
    Public Sub FreeAgentsOpenInSeasonOnly()
        ' The game date is saved first and restored in Finally, because several tests in the
        ' shared league move it.
        Dim iDay As Integer = League.GameDate
        AsCommissioner()
        Try
            ' The sixth flag in updateUserMenuStatus is expected to read 'F' at the fixture's date
            ' and 'T' at day 150. The fifth flag is accepted either way, since its value is not
            ' under the test's control.
            Assert.Matches("updateUserMenuStatus\('0','T','T','F','[TF]', 'F',", Act("go help.html"))
            League.GameDate = 150
            Assert.Matches("updateUserMenuStatus\('0','T','T','F','[TF]', 'T',", Act("go help.html"))
            Assert.Contains("=== page freeagents.html", Act("press FAs"))
        Finally
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub MenuBadgesShowUnreadMailAndTodaysCall()
        AsUser()
        ' Adds one unread email and one untaken call dated today to the user's owner database, so
        ' each badge has something to show.
        Dim db = g_ownerDB(L.User)
        db.executeSQL("INSERT INTO Emails (Subject, Day, UserID, Read) VALUES ('Hello', 1, " & L.User & ", 0)")
        db.executeSQL("INSERT INTO Calls (Subject, Day, UserID, Taken) VALUES ('meeting', " & League.GameDate & ", " & L.User & ", 0)")
        Try
            ' "show" prints an element's current text, so the badge values can be read after the
            ' page has drawn.
            Dim s As String = Act("go office.html", "show #mnuEmail", "show #mnuPhone")
            ' The mail badge must read exactly 1; \b stops "10" from matching. The phone badge
            ' shows NEW for the call dated today.
            Assert.Matches("#mnuEmail:\s*1\b", s)
            Assert.Matches("#mnuPhone:\s*NEW", s)
            Assert.Contains("updateSideMenuStatus(5,'F',", s)
            ' Stage and alert count depend on league state, so they are checked only when there is
            ' something to show.
            If GetStage() <> "" Then Assert.Contains("#stage: " & GetStage(), s)
            If GetAlertCount() > 0 Then Assert.Contains("#mnuAlerts: " & GetAlertCount(), s)
        Finally
            ' Rows are removed by the subjects inserted above. Afterwards the second argument of
            ' updateSideMenuStatus is expected to turn back from 'F' to 'T'.
            db.executeSQL("DELETE FROM Emails WHERE Subject = 'Hello'")
            db.executeSQL("DELETE FROM Calls WHERE Subject = 'meeting'")
        End Try
        Assert.Contains("updateSideMenuStatus(5,'T',", Act("go office.html"))
    End Sub

    <Fact>
    Public Sub CoachNotesAreSavedInTheOwnersFile()
        AsUser()
        Act("go office.html")
        ' Calls the handler directly with a two-line note joined by LF. The stored text has the
        ' break encoded as the entities "&#013;&#010;", and the page shows it again as CR LF.
        Call New usermenu().loadSaveNotes(webui, Fields("s1", "press the pace" & vbLf & "rest the starters"))
        ' Single() also requires CoachNotes to hold exactly one row, so a saved note replaces any
        ' earlier one rather than adding to it.
        Assert.Equal("press the pace&#013;&#010;rest the starters", g_ownerDB(L.User).loadDataListSQL("SELECT Notes FROM CoachNotes").Single()("Notes"))
        Assert.Contains("field txtNotes = ""press the pace" & vbCrLf & "rest the starters""", Act("go office.html"))
    End Sub

    <Fact>
    Public Sub SideMenuBrowsesAnotherTeamOnTheSamePage()
        AsUser()
        ' The heading is the upper-cased city and team name followed by " COACHING STAFF", built
        ' from team 9's own record.
        Dim s As String = Open("staff.html", 9)
        Assert.Equal(9, League.TeamLoaded)
        Assert.Contains("#topheading: " & UCase(TeamList.Item(9).GetCityName & " " & TeamList.Item(9).GetTeamName) & " COACHING STAFF", s)
    End Sub

    <Fact>
    Public Sub AdvanceRoutesToTheStagePageAndPlaySimToTheDaySchedule()
        ' IsGM, the date and CanUsePriorSimDay are league state shared with other tests. The first
        ' two are restored in Finally.
        Dim iDay As Integer = League.GameDate
        ' days 2 to 5 wait for a user who is a GM: the computer's coach offers run only without one
        NonPlayerList.Item(L.User).IsGM = True
        AsUser()
        League.GameDate = 3
        Try
            ' Advance on day 3 does not reload. It returns the stage page in nextpage, and the
            ' test follows it as the client would, by setting nextpage and pressing NextPage.
            Dim s As String = Act("go office.html", "press Advance")
            Assert.Contains("""reload"":false", s)
            Assert.Contains("""nextpage"":""html/coachhireoffseason.html""", s)
            Assert.Contains("=== page coachhireoffseason.html", Act("set nextpage html/coachhireoffseason.html", "press NextPage"))
            ' The flag is set just before DaySchedule and must be False afterwards, which shows
            ' that opening the day schedule clears it.
            CanUsePriorSimDay = True
            Assert.Contains("=== page dayschedule.html", Act("press DaySchedule"))
            Assert.False(CanUsePriorSimDay)
        Finally
            NonPlayerList.Item(L.User).IsGM = False
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub AdvanceOnDraftDayIsRefusedWhileAStaffIsShort()
        Dim iDay As Integer = League.GameDate
        ' Coach slot 4 of team 21 is saved, then emptied by setting it to 0. On day 9 Advance must
        ' refuse with the toast and an empty nextpage. The coach is put back in Finally.
        Dim iCoach As Integer = TeamList.Item(21).GetCoachID(4)
        AsCommissioner()
        League.GameDate = 9
        TeamList.Item(21).SetCoachID(0, 4)
        Try
            Dim s As String = Act("go help.html", "press Advance")
            Assert.Contains(Toast("One or more teams does not have a full coaching staff! You will not be able to proceed until all coaching spots are filled. You can save your game and login as the commissioner to fill coaching spots"), s)
            Assert.Contains("""nextpage"":""""", s)
        Finally
            TeamList.Item(21).SetCoachID(iCoach, 4)
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub AdvanceToSummerInvitesIsRefusedWhileAUsersTeamHasNotInvitedItsOwn()
        Dim iDay As Integer = League.GameDate
        ' Team 5's summer roster and its first current player are saved before being changed. The
        ' date is saved too, and all of them are restored in Finally.
        Dim oSummer As clsTeam = SummerTeamList.Item(5)
        Dim oPlayer As clsPlayer = PlayerList.Item(TeamList.Item(5).GetCurrentPlayers(1))
        Dim n As Integer = oSummer.NumPlayers, iAge As Integer = oPlayer.Age, iExp As Integer = oPlayer.GetExperience(1), iYears As Integer = oPlayer.ContractYearsLeft
        AsUser()
        League.GameDate = 13
        ' The summer roster is emptied, and the player is made 22 years old with no experience and
        ' two contract years left. Advancing on day 13 must then be refused with the toast about
        ' teams that have not invited their own players.
        oSummer.NumPlayers = 0
        oPlayer.Age = 22 : oPlayer.SetExperience(0, 1) : oPlayer.ContractYearsLeft = 2
        Try
            Assert.Contains(Toast("One or more teams have not assigned their own players to their summer league team. You will not be able to proceed to inviting non-roster players until each team has invited its own players first"), Act("go help.html", "press Advance"))
        Finally
            oSummer.NumPlayers = n
            oPlayer.Age = iAge : oPlayer.SetExperience(iExp, 1) : oPlayer.ContractYearsLeft = iYears
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub SummerSigningsForAllTeamsEndWhenTheFreeAgentsLeftHaveNoCredits()
        ' the summer invites' final pass with team 7's summer roster empty and the one free agent it
        ' may invite at 0 credits, which no team picks
        Dim oFree As List(Of clsPlayer) = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).Where(Function(p) p.TeamID = 0 And p.OwnedBy = 0).ToList()
        ' From those it picks the first aged 27 or less, with at most 3 years' experience, country
        ' 1, not an RFA and with no rights held.
        Dim oLeft As clsPlayer = oFree.First(Function(p) p.Age <= 27 And p.GetExperience(1) <= 3 And p.Country = 1 And Not p.IsRFA And p.RightsHeld = 0)
        ' The array is zero-based, so team t's roster size is kept at index t-1.
        Dim iSizes() As Integer = Enumerable.Range(1, League.NumTeams).Select(Function(t) SummerTeamList.Item(t).NumPlayers).ToArray()
        Dim iCredits As Integer = oLeft.Credits
        ' Every other free agent is set to OwnedBy -1, so the single player left at 0 is oLeft,
        ' now with zero credits.
        For Each p As clsPlayer In oFree
            p.OwnedBy = -1
        Next
        oLeft.OwnedBy = 0 : oLeft.Credits = 0
        ' Every summer roster is set to 12 except team 7's, which is emptied, so team 7 is the
        ' only team with room.
        For t As Integer = 1 To League.NumTeams
            SummerTeamList.Item(t).NumPlayers = If(t = 7, 0, 12)
        Next
        Try
            ' Runs the signing pass on a worker thread. Wait returns False if it has not finished
            ' within 60 seconds, so a pass that never ends fails the test instead of hanging the
            ' run.
            Assert.True(Task.Run(Sub() SignSummerLeague(True, True, False)).Wait(TimeSpan.FromSeconds(60)))
            ' Team 7 must still be empty once the pass ends, since the only free agent left has no
            ' credits.
            Assert.Equal(0, SummerTeamList.Item(7).NumPlayers)
        Finally
            For Each p As clsPlayer In oFree
                p.OwnedBy = 0
            Next
            oLeft.Credits = iCredits
            For t As Integer = 1 To League.NumTeams
                SummerTeamList.Item(t).NumPlayers = iSizes(t - 1)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub SummerInviteToAFullRosterIsRefused()
        Dim oSummer As clsTeam = SummerTeamList.Item(5)
        Dim n As Integer = oSummer.NumPlayers
        ' The first player on no team and held by no one. OwnedBy is set back to 0 in Finally in
        ' case the invite went through.
        Dim oFree As clsPlayer = Enumerable.Range(1, PlayerList.Count).Select(Function(i) PlayerList.Item(i)).First(Function(p) p.TeamID = 0 And p.OwnedBy = 0)
        AsUser()
        ' With the summer roster at 12, AddInvite must leave both the count and the player's
        ' OwnedBy unchanged.
        oSummer.NumPlayers = 12
        Try
            Act("go summerinvites.html", "set iPlayer " & oFree.PlayerID, "press AddInvite")
            Assert.Equal(12, oSummer.NumPlayers)
            Assert.Equal(0, oFree.OwnedBy)
        Finally
            oSummer.NumPlayers = n
            oFree.OwnedBy = 0
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheLeagueUnderTheNewNameWithABackup()
        ' The settings database sits under app/data beside the test binaries. Its LastSave value
        ' is read first so the Finally can put it back.
        Dim sSettings As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "app", "data", "gamesettings.db")
        Dim oLast As Object
        Using db As New ElectricUI.Au.DataAccess.SQLite(sSettings)
            oLast = db.loadDataListSQL("SELECT LastSave FROM Settings").First()("LastSave")
        End Using
        AsUser()
        Try
            ' validate must accept an unused name with ok true and retry false before doSave is
            ' called with the same name.
            Assert.Contains("""ok"":true,""retry"":false", Act("go office.html", "call validate " & L.SaveAsName))
            Act("call doSave " & L.SaveAsName)
            ' After the save the league's name slot 0 is the new name. The save writes <name>.pbb,
            ' a <name> folder holding career.pbb and the coach file Pat_Doe.coa, and a copy under
            ' backups/<name>.
            Assert.Equal(L.SaveAsName, League.GetSaveName(0))
            Assert.True(File.Exists(Path.Combine(Saves, L.SaveAsName & ".pbb")))
            Assert.True(File.Exists(Path.Combine(Saves, L.SaveAsName, "career.pbb")))
            Assert.True(File.Exists(Path.Combine(Saves, L.SaveAsName, "Pat_Doe.coa")))
            Assert.True(File.Exists(Path.Combine(Saves, "backups", L.SaveAsName, L.SaveAsName & ".pbb")))
            Using db As New ElectricUI.Au.DataAccess.SQLite(sSettings)
                Assert.EndsWith(L.SaveAsName & ".pbb", CStr(db.loadDataListSQL("SELECT LastSave FROM Settings").First()("LastSave")))
            End Using
        Finally
            Using db As New ElectricUI.Au.DataAccess.SQLite(sSettings)
                ' The parameter carries the saved value back as it was, without turning it into
                ' text inside the SQL.
                db.executeSQL("UPDATE Settings SET LastSave = @p", New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite) From {New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@p", .value = oLast}})
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsOverAnExistingFileIsRefusedWhenTheUserDeclines()
        ' A fresh name with an empty .pbb file already written, so validate finds an existing file
        ' and asks before overwriting.
        Dim sName As String = "MX" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim sAsked As String = ""
        File.WriteAllText(Path.Combine(Saves, sName & ".pbb"), "")
        ' The program's Yes/No box is answered No from a timer, which ticks inside the box's loop.
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    ' Takes the last open form that is both visible and modal.
                                    ' Ticks that come before the box opens find nothing and
                                    ' return.
                                    Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                    If f Is Nothing Then Return
                                    ' Reads the private msgbox_text field by reflection. The ?.
                                    ' means a form without that field gives Nothing, and CStr
                                    ' turns that into "", which fails the assertion below.
                                    sAsked = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f))
                                    ' The "&" marks a keyboard shortcut in button text, so it is
                                    ' removed before the text is compared with "No".
                                    Buttons(f).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick()
                                End Sub
        oTimer.Start()
        Dim oResult As Object
        Try
            ' Calls validate directly. The Finally stops the timer and deletes the file whether
            ' validate returns or throws.
            oResult = New inc_saveas().validate(sName)
        Finally
            oTimer.Stop()
            File.Delete(Path.Combine(Saves, sName & ".pbb"))
        End Try
        Assert.Equal("You already have a file with this name. Are you sure you want to overwrite?", sAsked)
        ' oResult is an Object, so retry and msg are read by late binding. After a No, retry is
        ' True and the message asks for another name.
        Assert.True(oResult.retry)
        Assert.Equal("Please try another name.", oResult.msg)
    End Sub

    ''' <summary>
    ''' Recursive: it returns a control's direct Button children, then the buttons of every child
    ''' control in turn, so a button nested inside panels is still found.
    ''' </summary>
    Private Shared Function Buttons(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button)().Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) Buttons(x)))
    End Function

#End Region

#Region "Office"

    <Fact>
    Public Sub OfficeShowsTheProfileJobSecurityAndOwnerGoals()
        Dim oUser As clsNonPlayer = NonPlayerList.Item(L.User)
        AsUser()
        ' PlanWin 3 is expected to show as "WIN THE DIVISION". FireRating 2 is expected to give
        ' "jobsec":60 in the returned items.
        TeamList.Item(5).PlanWin = 3
        oUser.FireRating = 2
        Dim s As String = Act("go office.html", "call returnItems")
        Assert.Contains("#user: Pat Doe", s)
        Assert.Contains("#userjob: Head Coach", s)
        Assert.Contains("#userteam: " & TeamList.Item(5).GetCityName & " " & TeamList.Item(5).GetTeamName, s)
        Assert.Contains("#age: 40 years old", s)
        Assert.Contains("#teamgoals: WIN THE DIVISION", s)
        ' The budget is formatted with "0,000", so for example 45000000 shows as "$45,000,000".
        Assert.Contains("#playerbudget: $" & Format(CalculatePlayerBudget(5), "0,000"), s)
        Assert.Contains("""jobsec"":60", s)
    End Sub

    <Fact>
    Public Sub OfficeSetsTheUsersCoachingPhilosophy()
        Dim oUser As clsNonPlayer = NonPlayerList.Item(L.User)
        ' The eight buttons line up in order with the eight properties checked below. Value k+2
        ' goes to button k, so the settings are 2 through 9.
        Dim sButtons() As String = {"ChangePlayerPref", "ChangeRotation", "ChangePace", "ChangeOffCrash", "ChangeDefIntensity", "ChangeDefCrash", "ChangeFullCtD", "ChangeZoneD"}
        AsUser()
        Act("go office.html")
        For k As Integer = 0 To 7
            Act("set i1 " & (k + 2), "press " & sButtons(k))
        Next
        Assert.Equal({2, 3, 4, 5, 6, 7, 8, 9}, {oUser.PlayerPref, oUser.Rotation, oUser.OffPace, oUser.CrashOffReb, oUser.DefIntesity, oUser.CrashDefReb, oUser.FullCtD, oUser.ZoneD})
        ' The same values come back as phil1 to phil8, in the same order as the buttons.
        Assert.Contains("""phil1"":2,""phil2"":3,""phil3"":4,""phil4"":5,""phil5"":6,""phil6"":7,""phil7"":8,""phil8"":9", Act("call returnItems"))
    End Sub

#End Region

#Region "Staff and coach hiring"

    <Fact>
    Public Sub TrainingBudgetIsSetAndTheRemainingBudgetShown()
        ' Runs as the commissioner on team 9's staff page. Training level 1 is set and must be
        ' stored, and the reply must report that the budget is not exceeded.
        Dim oTeam As clsTeam = TeamList.Item(9)
        AsCommissioner()
        Open("staff.html", 9)
        Dim s As String = Act("set i1 1", "press ChangeBudget", "show #budget")
        Assert.Equal(1, oTeam.TrainingStaff)
        Assert.Contains("""overbudget"":""N"",""settraining"":1", s)
        ' Remaining budget = staff budget − Int(0.5% of the salary cap) − the first-year pay of
        ' every filled coach slot from 1 to 4, skipping empty slots (id 0). For example, a
        ' 3,000,000 budget, a 100,000,000 cap and coaches paid 1,000,000 leave 1,500,000. The test
        ' expects level 1 to cost that half percent.
        Dim lLeft As Long = CalculateStaffBudget(9) - Int(League.SalaryCap * 0.005) - Enumerable.Range(1, 4).Where(Function(c) oTeam.GetCoachID(c) > 0).Sum(Function(c) CLng(NonPlayerList.Item(oTeam.GetCoachID(c)).GetContractYear(1)))
        ' Regex.Escape keeps the formatted amount literal inside the pattern.
        Assert.Matches("#budget:\s*Remaining Budget: \$" & Regex.Escape(Format(lLeft, "0,000")), s)
    End Sub

    <Fact>
    Public Sub TrainingBudgetOverTheOwnersBudgetIsSteppedBack()
        ' The 2nd assistant's first-year pay is raised to 50,000,000 so that training level 4
        ' cannot fit the budget. The pay is restored in Finally.
        Dim oCoach As clsNonPlayer = NonPlayerList.Item(TeamList.Item(9).GetCoachID(3))
        Dim lPay As Integer = oCoach.GetContractYear(1)
        AsCommissioner()
        Open("staff.html", 9)
        oCoach.SetContractYear(50000000, 1)
        Try
            ' Asking for level 4 is reported as over budget, and the level actually set is stepped
            ' back to 3.
            Assert.Contains("""overbudget"":""Y"",""settraining"":3", Act("set i1 4", "press ChangeBudget"))
        Finally
            oCoach.SetContractYear(lPay, 1)
        End Try
    End Sub

    <Fact>
    Public Sub FiringACoachShowsHisBuyOutAndLeavesThePostOpen()
        Dim oTeam As clsTeam = TeamList.Item(10)
        Dim oCoach As clsNonPlayer = NonPlayerList.Item(oTeam.GetCoachID(2))
        Dim lBuyout As Long = 0
        ' The buyout is the sum of years 1 through ContractYears, with at least year 1 counted
        ' when ContractYears is 0. For example, years of 400,000 and 450,000 cost $850,000.
        For y As Integer = 1 To Math.Max(1, oCoach.ContractYears)
            lBuyout += oCoach.GetContractYear(y)
        Next
        AsCommissioner()
        Open("staff.html", 10)
        ' i1 2 selects the 1st assistant's slot. Firing shows the buyout text first, and nothing
        ' changes until AcceptFireCoach is pressed.
        Dim s As String = Act("set i1 2", "press FireCoach", "show #firecoachtext")
        Assert.Contains("You are about to fire " & oCoach.GetFirstName & " " & oCoach.GetLastName & ". This will cost your team $" & Format(lBuyout, "0,000") & " to buy out his contract.", s)
        s = Act("press AcceptFireCoach", "call returnItems")
        Assert.Contains("=== page staff.html", s)
        ' After accepting, the slot holds 0, the coach has no team, no years and no pay, and the
        ' slot's rating11 field reads 0.
        Assert.Equal(0, oTeam.GetCoachID(2))
        Assert.Equal({0, 0, 0}, {oCoach.TeamID, oCoach.ContractYears, oCoach.GetContractYear(1)})
        Assert.Contains("""rating11"":0,", s)
        Assert.Contains("have fired <a nonplayerID=" & oCoach.NonPlayerID & " ", LastTransaction())
    End Sub

    <Fact>
    Public Sub GeneralManagerNamesHimselfHeadCoach()
        Dim oTeam As clsTeam = TeamList.Item(11)
        Dim oGM As clsNonPlayer = NonPlayerList.Item(oTeam.GMID)
        AsCommissioner()
        Open("staff.html", 11)
        ' Team 11's head coach, slot 1, is fired first so the GM has an open post to take.
        Act("set i1 1", "press FireCoach", "press AcceptFireCoach")
        Dim s As String = Act("press BecomeCoach", "show #becomecoachtext")
        Assert.Contains("""active"":""Y""", s)
        ' The salary is taken from the dialog text as digits and commas. It must be present, and
        ' after the commas are removed it must equal year 3 of the GM's new three-year contract;
        ' for example, "1,250,000" becomes 1250000.
        Dim sPay As String = Regex.Match(s, "assigned a salary of \$([\d,]+) per season for three years").Groups(1).Value
        Assert.NotEqual("", sPay)
        Assert.Contains("=== page staff.html", Act("press AcceptBecomeCoach"))
        Assert.Equal(oGM.NonPlayerID, oTeam.GetCoachID(1))
        Assert.True(oGM.IsCoach)
        Assert.Equal(3, oGM.ContractYears)
        Assert.Equal(CInt(sPay.Replace(",", "")), oGM.GetContractYear(3))
        Assert.Contains("have named GM", LastTransaction())
        ' The league's news table must hold the "Double duty" headline with team 11 as its main
        ' team.
        Assert.Contains("Double duty for " & oGM.GetLastName & " as new " & oTeam.GetTeamName & " coach", g_gameDB.loadDataListSQL("SELECT Title FROM MediaNews WHERE MainTeam = 11").Select(Function(r) CStr(r("Title"))))
    End Sub

    <Fact>
    Public Sub CoachesArePromotedAndDemotedBetweenSlots()
        Dim oTeam As clsTeam = TeamList.Item(12)
        Dim oCoach As clsNonPlayer = NonPlayerList.Item(oTeam.GetCoachID(3))
        AsCommissioner()
        Open("staff.html", 12)
        ' Firing the 1st assistant, slot 2, leaves the post open that the 2nd assistant, slot 3,
        ' is promoted into.
        Act("set i1 2", "press FireCoach", "press AcceptFireCoach")
        ' Attitude 50, level 3 and zero wins are the values under which the coach is expected to
        ' welcome the promotion.
        oCoach.Attitude = 50 : oCoach.CoachLevel = 3 : oCoach.SetWins(0, 1)
        Assert.Contains("is very interested in the promotion", Act("set i1 3", "press PromoteCoach", "show #promotecoachtext"))
        Act("press AcceptPromoteCoach")
        Assert.Equal({oCoach.NonPlayerID, 0}, {oTeam.GetCoachID(2), oTeam.GetCoachID(3)})
        ' Promotion raises the attitude from 50 to 60. The demotion below lowers it to 40.
        Assert.Equal(60, oCoach.Attitude)
        Assert.Contains("to the position of 1st assistant coach", LastTransaction())
        Assert.Contains("is regretfully willing to accept this demotion", Act("set i1 2", "press DemoteCoach", "show #demotecoachtext"))
        Act("press AcceptDemoteCoach")
        ' Demoting slot 2 moves the coach back to slot 3 and leaves slot 2 empty again.
        Assert.Equal({0, oCoach.NonPlayerID}, {oTeam.GetCoachID(2), oTeam.GetCoachID(3)})
        Assert.Equal(40, oCoach.Attitude)
        Assert.Contains("have demoted", LastTransaction())
        Assert.Contains("to the position of 2nd assistant coach", LastTransaction())
    End Sub

    ''' <summary>A computer coach of team 13 on a one-year deal who asks $700,000 for two more years (the season sets such demands).</summary>
    Private Function CoachAskingForAnExtension() As clsNonPlayer
        ' Years 2 to 7 are zeroed so the only pay on the contract is 500,000 in year 1. The
        ' demand, minimums and chances are stored per team, here team 13.
        Dim oCoach As clsNonPlayer = NonPlayerList.Item(TeamList.Item(13).GetCoachID(3))
        oCoach.ContractYears = 1 : oCoach.Attitude = 50
        For y As Integer = 1 To 7
            oCoach.SetContractYear(If(y = 1, 500000, 0), y)
        Next
        oCoach.SetChancesLeft(3, 13) : oCoach.SetCurrentDemand(700000, 13) : oCoach.SetYearsDemand(2, 13)
        oCoach.SetMinimumAccepting(600000, 13) : oCoach.SetMinimumYears(1, 13)
        ' Ends on team 13's staff page as the commissioner, so callers can press the negotiation
        ' buttons straight away.
        AsCommissioner()
        Open("staff.html", 13)
        Return oCoach
    End Function

    <Fact>
    Public Sub ExtendingACoachAtHisDemandAddsTheYears()
        Dim oCoach As clsNonPlayer = CoachAskingForAnExtension()
        Dim s As String = Act("set i1 3", "press NegotiateCoach", "show #negotiatecoachtext")
        Assert.Contains("Demand : $700,000 / 2 years", s)
        ' An offer of 500,000 for 2 years is below the minimum asked and is refused, and the
        ' contract stays at one year.
        Assert.Contains("No, that's no good, it's not what I'm looking for.", Act("set i1 500000", "set i2 2", "press AcceptNegotiateCoach", "show #negotiatecoachtext"))
        Assert.Equal(1, oCoach.ContractYears)
        Assert.Contains("I accept your offer!", Act("set i1 700000", "set i2 2", "press AcceptNegotiateCoach", "show #negotiatecoachtext"))
        ' Accepting 700,000 for 2 years keeps year 1 at 500,000 and appends the two new years, so
        ' ContractYears becomes 3 and the attitude rises from 50 to 80.
        Assert.Equal({3, 500000, 700000, 700000}, {oCoach.ContractYears, oCoach.GetContractYear(1), oCoach.GetContractYear(2), oCoach.GetContractYear(3)})
        Assert.Equal(80, oCoach.Attitude)
        Assert.Contains("have extended the contract of", LastTransaction())
        Assert.Contains("=== page staff.html", Act("press CloseNegotiateCoach"))
    End Sub

    <Fact>
    Public Sub ExtensionOfNoYearsOrNoMoneyIsRefused()
        Dim oCoach As clsNonPlayer = CoachAskingForAnExtension()
        ' One submission with both 0 years and $0 produces both toasts, and the contract is not
        ' changed.
        Dim s As String = Act("set i1 3", "press NegotiateCoach", "set i1 0", "set i2 0", "press AcceptNegotiateCoach")
        Assert.Contains(Toast("You cannot offer a 0 year extension"), s)
        Assert.Contains(Toast("You cannot offer a $0 contract"), s)
        Assert.Equal(1, oCoach.ContractYears)
    End Sub

    <Fact>
    Public Sub ExtensionOfMoreThanFiveYearsIsRefused()
        Dim oCoach As clsNonPlayer = CoachAskingForAnExtension()
        ' Six years is one more than the five allowed, so the offer is refused even at the full
        ' demand.
        Assert.Contains(Toast("You cannot offer more than a 5 year extension"), Act("set i1 3", "press NegotiateCoach", "set i1 700000", "set i2 6", "press AcceptNegotiateCoach"))
        Assert.Equal(1, oCoach.ContractYears)
    End Sub

    <Fact>
    Public Sub CoachWithMoreThanTwoYearsLeftWillNotTalk()
        Dim oCoach As clsNonPlayer = CoachAskingForAnExtension()
        ' With three years left the negotiation window opens inactive and shows no demand.
        oCoach.ContractYears = 3
        Dim s As String = Act("set i1 3", "press NegotiateCoach", "show #negotiatecoachtext")
        Assert.Contains("""active"":""N""", s)
        Assert.Contains("Demand : I am not interested in an extension now.", s)
    End Sub

    <Fact>
    Public Sub CoachWithNoChancesLeftWillNotTalk()
        Dim oCoach As clsNonPlayer = CoachAskingForAnExtension()
        ' Chances are stored per team, so zeroing team 13's count is enough to end the talks.
        oCoach.SetChancesLeft(0, 13)
        Dim s As String = Act("set i1 3", "press NegotiateCoach", "show #negotiatecoachtext")
        Assert.Contains("""active"":""N""", s)
        Assert.Contains("Reply : Forget it, you had your chance.", s)
    End Sub

    <Fact>
    Public Sub AMultiplayerGMsStaffMovesGoThroughTheCommissioner()
        ' Runs as the user on another team's staff page with the league set to multiplayer and
        ' GameType 2. Both settings are restored in Finally.
        Dim iType As Integer = League.GameType
        Dim oCoach As clsNonPlayer = CoachAskingForAnExtension()
        AsUser()
        League.IsMPLeague = True : League.GameType = 2
        Try
            Open("staff.html", 13)
            Dim s As String = Act("set i1 3", "press FireCoach", "show #firecoachtext")
            Assert.Contains("""active"":""N""", s)
            Assert.Contains("If you wish to fire the coach, please email your commissioner.", s)
            ' The negotiation relies on i1 still holding 3 from the firing step. Each move only
            ' shows the email-the-commissioner message and changes nothing: the contract stays at
            ' one year and slot 3 keeps its coach.
            s = Act("press NegotiateCoach", "set i1 700000", "set i2 2", "press AcceptNegotiateCoach")
            Assert.Contains(Toast("To make this contract offer please email your commissioner with the appropriate details"), s)
            Assert.Equal(1, oCoach.ContractYears)
            Assert.Contains(Toast("To hire this coach please email your commissioner"), Act("press ViewCoaches", "set npID " & oCoach.NonPlayerID, "set level 3", "press Hire"))
            Assert.Equal(oCoach.NonPlayerID, TeamList.Item(13).GetCoachID(3))
        Finally
            League.IsMPLeague = False : League.GameType = iType
        End Try
    End Sub

    <Fact>
    Public Sub StaffMemberIsEdited()
        Dim oGM As clsNonPlayer = NonPlayerList.Item(TeamList.Item(14).GMID)
        AsCommissioner()
        Open("staff.html", 14)
        ' With i1 0, EditCoach opens the GM, as the first-name field shows, rather than a coaching
        ' slot.
        Assert.Contains("field txteditfirstname = """ & oGM.GetFirstName & """", Act("set i1 0", "press EditCoach", "show"))
        ' Clothes with i1 3 is what the CoachStyle check of 3 below depends on.
        Act("set i1 3", "press Clothes")
        ' s1/s2 carry the names and i1/i2 the age and style. returnItems redraws the page so that
        ' #gmname shows the new name.
        Dim s As String = Act("set s1 Nora", "set s2 Vance", "set i1 52", "set i2 3", "press AcceptEditCoach", "call returnItems", "show #gmname")
        Assert.Equal({"Nora", "Vance"}, {oGM.GetFirstName, oGM.GetLastName})
        Assert.Equal({52, 3}, {oGM.Age, oGM.CoachStyle})
        Assert.Matches("#gmname:\s*Nora Vance", s)
    End Sub

    ''' <summary>Team 16 with its 3rd assistant's post open and an unattached level-4 coach asking $300,000 for two years.</summary>
    Private Function OpenPostOnTeam16() As clsNonPlayer
        ' The first unattached, non-human coach in the list. Level and demand are set for team 16,
        ' the team the hiring tests use.
        Dim oCoach As clsNonPlayer = Enumerable.Range(1, NonPlayerList.Count).Select(Function(i) NonPlayerList.Item(i)).First(Function(c) c.TeamID = 0 And c.IsCoach And Not c.IsHuman)
        oCoach.CoachLevel = 4 : oCoach.SetCurrentDemand(300000, 16) : oCoach.SetYearsDemand(2, 16)
        AsCommissioner()
        Open("staff.html", 16)
        ' Fires whoever holds slot 4, so every test that calls this starts with the post open,
        ' whichever test ran first.
        If TeamList.Item(16).GetCoachID(4) > 0 Then Act("set i1 4", "press FireCoach", "press AcceptFireCoach")
        Return oCoach
    End Function

    <Fact>
    Public Sub HiringACoachFillsTheOpenPost()
        Dim iDay As Integer = League.GameDate
        Dim oCoach As clsNonPlayer = OpenPostOnTeam16()
        ' Day 20 is the date at which these tests expect coach hiring to be open.
        ' CoachHiringIsClosedBeforeTheDraft shows it closed at the fixture's own date.
        League.GameDate = 20
        Try
            Dim s As String = Act("press ViewCoaches", "call returnItems", "show #ddselectcoachpos")
            Assert.Contains("=== page coachFA.html", s)
            Assert.Contains("""active"":""Y""", s)
            Assert.Matches("#ddselectcoachpos:\s*3rd Assistant", s)
            ' With b4 set to true the list includes the chosen coach as a link carrying his id.
            Assert.Contains("<a nonplayerID=" & oCoach.NonPlayerID & " class='nonplayer-link'>", Act("set b4 true", "press ShowCoaches"))
            ' npID and level stay set for the later press of Hire, which has no inputs of its own.
            s = Act("set npID " & oCoach.NonPlayerID, "set level 4", "press ShowCoachToHire", "show #contractoffer")
            Assert.Contains("""interest"":""Y""", s)
            Assert.Contains("Asking : $300,000 per year / 2 years", s)
            Assert.Contains("=== page staff.html", Act("press Hire"))
            Assert.Equal(oCoach.NonPlayerID, TeamList.Item(16).GetCoachID(4))
            ' The hire puts the coach on team 16 at level 4, with two years at the 300,000 he
            ' asked.
            Assert.Equal({16, 4, 2, 300000, 300000}, {oCoach.TeamID, oCoach.CoachLevel, oCoach.ContractYears, oCoach.GetContractYear(1), oCoach.GetContractYear(2)})
            Assert.Contains("as their 3rd assistant coach", LastTransaction())
        Finally
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub HiringWithoutAPositionIsRefused()
        Dim iDay As Integer = League.GameDate
        Dim oCoach As clsNonPlayer = OpenPostOnTeam16()
        League.GameDate = 20
        Try
            ' The level is set to an empty value. Hire must then toast, leave slot 4 empty and
            ' keep the coach page open.
            Dim s As String = Act("press ViewCoaches", "call returnItems", "set npID " & oCoach.NonPlayerID, "set level ", "press Hire")
            Assert.Contains(Toast("You did not select the position to hire this coach for!"), s)
            Assert.Equal(0, TeamList.Item(16).GetCoachID(4))
            Assert.Contains("=== page coachFA.html", Act("show"))
        Finally
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub CoachHiringIsClosedBeforeTheDraft()
        OpenPostOnTeam16()
        ' At the fixture's date the page is inactive, and the position dropdown does not offer the
        ' open post.
        Dim s As String = Act("press ViewCoaches", "call returnItems", "show #ddselectcoachpos")
        Assert.Contains("""active"":""N""", s)
        Assert.DoesNotContain("3rd Assistant", s)
    End Sub

    <Fact>
    Public Sub HeadCoachIsNotInterestedInAnAssistantsPost()
        Dim iDay As Integer = League.GameDate
        Dim oCoach As clsNonPlayer = OpenPostOnTeam16()
        ' Level 1 makes him a head coach, and he is expected to answer "Not Interested" to the 3rd
        ' assistant's post.
        oCoach.CoachLevel = 1
        League.GameDate = 20
        Try
            Dim s As String = Act("press ViewCoaches", "call returnItems", "set npID " & oCoach.NonPlayerID, "set level 4", "press ShowCoachToHire", "show #contractoffer")
            Assert.Contains("""interest"":""N""", s)
            Assert.Matches("#contractoffer:\s*Not Interested", s)
        Finally
            League.GameDate = iDay
        End Try
    End Sub

#End Region

#Region "Depth chart"

    <Fact>
    Public Sub DepthChartSwapShowsAndSurvivesASaveAndLoad()
        Dim oTeam As clsTeam = TeamList.Item(5)
        ' The first two depth slots and the whole 5×26 substitution matrix are saved, so the swap
        ' can be checked after a save and reload.
        Dim p1 As Integer = oTeam.GetDepthChart(1), p2 As Integer = oTeam.GetDepthChart(2)
        ' The array runs from 0 to 5 and 0 to 26, but only indexes 1 and up are used, matching
        ' GetSubMatrix.
        Dim iBefore(5, 26) As Integer
        For b As Integer = 1 To 5
            For a As Integer = 1 To 26
                iBefore(b, a) = oTeam.GetSubMatrix(b, a)
            Next
        Next
        AsUser()
        Assert.Contains("""allowcoach"":true", Open("depth.html", 5) & Act("call returnItems"))
        ' swapboth true swaps the two players in the depth chart and in the substitution matrix
        ' alike.
        Dim s As String = Act("set iPlayer " & p1, "set iPlayer2 " & p2, "set iDepthSwap1 1", "set iDepthSwap2 2", "set swapboth true", "press SwapDepth", "press ShowDepth")
        Assert.Contains("""madeswap"":true", s)
        Assert.Contains("<tbody><tr align='center'><td>" & p2 & "</td>", s)
        Dim sSave As String = Path.Combine(Saves, League.GetSaveName(0) & ".pbb")
        ' Writes the league to its own save file, clears every structure and loads the file back.
        ' TeamList must be read again afterwards because its entries are rebuilt.
        StoreBinary(sSave)
        CleanStructure()
        LoadGameBinary(sSave)
        oTeam = TeamList.Item(5)
        Assert.Equal({p2, p1}, {oTeam.GetDepthChart(1), oTeam.GetDepthChart(2)})
        For b As Integer = 1 To 5
            For a As Integer = 1 To 26
                ' Every matrix cell that held p1 must now hold p2 and the reverse, and all other
                ' cells must be unchanged. For example, a cell that was p1 before is p2 after the
                ' reload.
                Assert.Equal(If(iBefore(b, a) = p1, p2, If(iBefore(b, a) = p2, p1, iBefore(b, a))), oTeam.GetSubMatrix(b, a))
            Next
        Next
    End Sub

    <Fact>
    Public Sub DepthChartSwapIsRefusedWithoutCoachRights()
        Dim oTeam As clsTeam = TeamList.Item(7)
        Dim p1 As Integer = oTeam.GetDepthChart(1), p2 As Integer = oTeam.GetDepthChart(2)
        AsUser()
        ' Team 7 is not the user's team, so the head coach has no coaching rights there and the
        ' swap is refused.
        Assert.Contains("""allowcoach"":false", Open("depth.html", 7) & Act("call returnItems"))
        Assert.Contains("""madeswap"":false", Act("set iPlayer " & p1, "set iPlayer2 " & p2, "set iDepthSwap1 1", "set iDepthSwap2 2", "press SwapDepth"))
        Assert.Equal({p1, p2}, {oTeam.GetDepthChart(1), oTeam.GetDepthChart(2)})
    End Sub

    <Fact>
    Public Sub DepthChartSwapOfAnInactivePlayerIsRefused()
        Dim oTeam As clsTeam = TeamList.Item(5)
        Dim p1 As Integer = oTeam.GetDepthChart(1), p2 As Integer = oTeam.GetDepthChart(2)
        AsUser()
        Open("depth.html", 5)
        ' Marking p2 inactive is enough to refuse the swap. The flag is cleared in Finally before
        ' the depth chart is checked.
        PlayerList.Item(p2).Inactive = True
        Try
            Assert.Contains("""madeswap"":false", Act("set iPlayer " & p1, "set iPlayer2 " & p2, "set iDepthSwap1 1", "set iDepthSwap2 2", "press SwapDepth"))
        Finally
            PlayerList.Item(p2).Inactive = False
        End Try
        Assert.Equal({p1, p2}, {oTeam.GetDepthChart(1), oTeam.GetDepthChart(2)})
    End Sub

    Private Function Matrix(ByVal oTeam As clsTeam) As Integer()
        ' Flattens the matrix row by row into 130 values (5 rows of 26), so two snapshots can be
        ' compared cell by cell.
        Return (From b In Enumerable.Range(1, 5) From a In Enumerable.Range(1, 26) Select oTeam.GetSubMatrix(b, a)).ToArray()
    End Function

    <Fact>
    Public Sub SubstitutionMatrixIsEditedClearedAndRestoredFromTheLock()
        Dim oTeam As clsTeam = TeamList.Item(5)
        Dim p6 As Integer = oTeam.GetDepthChart(6)
        AsUser()
        Open("depth.html", 5)
        ' Puts the sixth depth player into row 1, space 5 of the matrix. That state is then
        ' locked, cleared to all zeros and restored exactly from the lock.
        Act("call returnItems", "set iMatrixPos 1", "set iMatrixSpace 5", "set iPlayer " & p6, "press SwapMatrix")
        Assert.Equal(p6, oTeam.GetSubMatrix(1, 5))
        Dim iLocked() As Integer = Matrix(oTeam)
        Act("press LockMatrix", "press ClearMatrix")
        Assert.True(Matrix(oTeam).All(Function(x) x = 0))
        Act("press RestoreMatrix")
        Assert.Equal(iLocked, Matrix(oTeam))
    End Sub

    <Fact>
    Public Sub AISuggestionsRebuildTheMatrixAndTheDepthChart()
        Dim oTeam As clsTeam = TeamList.Item(5)
        AsUser()
        Open("depth.html", 5)
        Act("press ClearMatrix", "press AISuggest")
        ' Both suggestion buttons must fill every one of the first 24 spaces in all 5 rows. Spaces
        ' 25 and 26 are not checked.
        Assert.True((From b In Enumerable.Range(1, 5) From a In Enumerable.Range(1, 24) Select oTeam.GetSubMatrix(b, a)).All(Function(x) x > 0))
        Act("press ClearMatrix", "press FullAISuggest")
        Assert.True((From b In Enumerable.Range(1, 5) From a In Enumerable.Range(1, 24) Select oTeam.GetSubMatrix(b, a)).All(Function(x) x > 0))
        ' Comparing the sorted depth chart with the sorted roster shows that FullAISuggest also
        ' rebuilds the depth chart, holding each current player exactly once.
        Assert.Equal(Enumerable.Range(1, oTeam.NumPlayers).Select(Function(i) oTeam.GetCurrentPlayers(i)).OrderBy(Function(x) x), Enumerable.Range(1, oTeam.NumPlayers).Select(Function(i) oTeam.GetDepthChart(i)).OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub AISuggestionsAreRefusedForMoreThanFifteenPlayers()
        Dim oTeam As clsTeam = TeamList.Item(5)
        Dim n As Integer = oTeam.NumPlayers
        AsUser()
        Open("depth.html", 5)
        Act("press ClearMatrix")
        ' A 16-player roster makes AISuggest refuse. The roster size is restored in Finally, and
        ' the matrix must still be all zeros from the clear.
        oTeam.NumPlayers = 16
        Dim s As String
        Try
            s = Act("press AISuggest")
        Finally
            oTeam.NumPlayers = n
        End Try
        Assert.Contains(Toast("Your team has more than 15 players on the active roster - please take the necessary steps to bring the roster back to 15 before performing this task"), s)
        Assert.True(Matrix(oTeam).All(Function(x) x = 0))
        ' Runs the suggestion again with the real roster so team 5 is left with a filled matrix.
        Act("press AISuggest")
    End Sub

    <Fact>
    Public Sub MatrixIsGeneratedFromMinutes()
        Dim oTeam As clsTeam = TeamList.Item(5)
        Dim p1 As Integer = oTeam.GetDepthChart(1)
        ' Counts the spaces among the first 24 of the 5 rows that hold p1, at two minutes each. 36
        ' minutes is therefore 18 spaces, and 48 minutes is all 24 positions of a full game.
        Dim Minutes = Function() 2 * (From b In Enumerable.Range(1, 5) From a In Enumerable.Range(1, 24) Where oTeam.GetSubMatrix(b, a) = p1).Count()
        AsUser()
        Open("depth.html", 5)
        Dim s As String = Act("press SetupMatrixGen", "show #startermins")
        Assert.Contains("field txtminutes1 = 0", Act("show"))
        Assert.Contains(PlayerList.Item(p1).GetLastName, s)
        ' i1 and i2 are the minutes for the first two starters. p1 must get exactly the 36 asked.
        Assert.Contains("=== page depth.html", Act("set i1 36", "set i2 30", "press GenerateMatrix"))
        Assert.Equal(36, Minutes())
        ' Asking 60 minutes gives 48, the most the counted spaces can hold.
        Act("set i1 60", "press GenerateMatrix")
        Assert.Equal(48, Minutes())
    End Sub

    <Fact>
    Public Sub PlayerPositionsAndSubOutLevelAreSet()
        Dim oTeam As clsTeam = TeamList.Item(5)
        Dim oPlayer As clsPlayer = PlayerList.Item(oTeam.GetDepthChart(3))
        AsUser()
        Open("depth.html", 5)
        Dim s As String = Act("set iEditPlayer " & oPlayer.PlayerID, "press PlayerEdit", "show #playerbio")
        Assert.Contains(oPlayer.GetFirstName & " " & oPlayer.GetLastName, s)
        ' d1 to d5 map in order to PG, SG, SF, PF and C.
        Act("set d1 true", "set d2 false", "set d3 true", "set d4 false", "set d5 true", "press UpdatePlayerPos")
        Assert.Equal({True, False, True, False, True}, {oPlayer.DepthPG, oPlayer.DepthSG, oPlayer.DepthSF, oPlayer.DepthPF, oPlayer.DepthC})
        Act("set iSub 40", "press UpdatePlayerSubOut")
        Assert.Equal(40, oPlayer.SubOut)
        s = Act("press PlayerEdit")
        Assert.Contains("""depthpg"":true,""depthsg"":false,""depthsf"":true,""depthpf"":false,""depthc"":true,""subout"":50", s)
        ' After ClearPlayerEdit the bio element prints nothing but whitespace.
        Assert.Matches("#playerbio:\s*$", Act("press ClearPlayerEdit", "show #playerbio").TrimEnd())
    End Sub

    <Fact>
    Public Sub GMManagesTheAffiliateWhoseDepthTheHeadCoachThenSets()
        Dim iAffil As Integer = TeamList.Item(5).AffilID
        AsCommissioner()
        Open("depth.html", 5)
        ' The commissioner sees the option to manage team 5's D-League affiliate. Setting manage
        ' flips the option label and sets ManageDLLineup.
        Assert.Contains("Manage D-Lg Affiliate Depth", Act("show #ddselectteamoption"))
        Dim s As String = Act("set manage true", "press MngAffiliate", "show #ddselectteamoption")
        Assert.True(TeamList.Item(5).ManageDLLineup)
        Assert.Contains("Stop Managing D-Lg Affiliate Depth", s)
        ' With the flag on, level 1 of loadChangeTeam moves from team 5 to its affiliate.
        Assert.Contains("""team"":" & iAffil, Act("call loadChangeTeam {""level"":1}"))
        AsUser()
        ' As the user, team 5's head coach gets coaching rights on the affiliate, and level 2
        ' leads back to team 5.
        s = Open("depth.html", iAffil) & Act("call returnItems", "call loadChangeTeam {""level"":2}")
        Assert.Contains("""allowcoach"":true", s)
        Assert.Contains("""team"":5", s)
        ' Clearing the flag removes the head coach's rights on the affiliate again.
        TeamList.Item(5).ManageDLLineup = False
        Assert.Contains("""allowcoach"":false", Open("depth.html", iAffil) & Act("call returnItems"))
    End Sub

    <Fact>
    Public Sub SummerViewShowsTheSummerLeagueDepth()
        Dim iDay As Integer = League.GameDate
        Dim oTeam As clsTeam = TeamList.Item(6), oSummer As clsTeam = SummerTeamList.Item(6)
        Dim p1 As Integer = oSummer.GetDepthChart(1), p2 As Integer = oSummer.GetDepthChart(2)
        AsCommissioner()
        ' On day 20 the depth page offers the summer view, and the swap below changes the summer
        ' team's chart while the main chart keeps its own first player.
        League.GameDate = 20
        Try
            Dim s As String = Open("depth.html", 6) & Act("call returnItems")
            Assert.Contains("View Summer League Depth", s)
            Act("set iPlayer " & p1, "set iPlayer2 " & p2, "set iDepthSwap1 1", "set iDepthSwap2 2", "press SwapDepth")
            Assert.Equal(p2, oSummer.GetDepthChart(1))
            Assert.NotEqual(p2, oTeam.GetDepthChart(1))
            ' With summer true the label switches to "View Main Depth" and the table shows the
            ' summer chart, with p2 first. With summer false it shows the main chart again.
            s = Act("set summer true", "press ChangeView", "show #ddselectteamoption", "press ShowDepth")
            Assert.Contains("View Main Depth", s)
            Assert.Contains("<tbody><tr align='center'><td>" & p2 & "</td>", s)
            s = Act("set summer false", "press ChangeView", "press ShowDepth")
            Assert.Contains("<tbody><tr align='center'><td>" & oTeam.GetDepthChart(1) & "</td>", s)
        Finally
            League.GameDate = iDay
        End Try
    End Sub

    <Fact>
    Public Sub ClearingTheSummerMatrixLeavesTheMainOne()
        Dim iDay As Integer = League.GameDate
        Dim oTeam As clsTeam = TeamList.Item(17), oSummer As clsTeam = SummerTeamList.Item(17)
        AsCommissioner()
        League.GameDate = 20
        Try
            Open("depth.html", 17)
            ' Switches team 17 to the summer view before suggesting, so AISuggest fills the summer
            ' matrix.
            Act("call returnItems", "set summer true", "press ChangeView", "press AISuggest")
            ' The main matrix must already hold players, so the check below can show that clearing
            ' the summer matrix leaves it alone.
            Dim iMain() As Integer = Matrix(oTeam)
            Assert.Contains(iMain, Function(x) x > 0)
            Assert.Contains(Matrix(oSummer), Function(x) x > 0)
            Act("press ClearMatrix")
            ' Clearing in the summer view zeros the summer matrix only, and the main matrix must
            ' be equal cell for cell.
            Assert.True(Matrix(oSummer).All(Function(x) x = 0))
            Assert.Equal(iMain, Matrix(oTeam))
        Finally
            League.GameDate = iDay
        End Try
    End Sub

#End Region

#Region "Strategy"

    <Fact>
    Public Sub StrategySetsSystemsAndMatchups()
        Dim oTeam As clsTeam = TeamList.Item(8)
        Dim p1 As Integer = oTeam.GetDepthChart(1)
        AsCommissioner()
        Assert.Contains("""active"":true", Open("strategy.html", 8) & Act("call returnItems"))
        ' Offense option 3 is expected to return the bar values 100, 80 and 40.
        Assert.Contains("""offbar1"":100,""offbar2"":80,""offbar3"":40", Act("set option 3", "press SetOffense"))
        ' Defense option 2 is stored as DefM2MStrat. Setting coach false turns off
        ' UseCoachSetting.
        Act("set option 2", "press SetDefense", "set coach false", "press UpdateUseCoach")
        Assert.Equal({3, 2}, {oTeam.OffStrat, oTeam.DefM2MStrat})
        Assert.False(oTeam.UseCoachSetting)
        ' For defender 1, d1 is the player, da1 the assignment and dm1 the matchup.
        Act("set d1 " & p1, "set da1 2", "set dm1 3", "press UpdateMatchups")
        Assert.Equal({p1, 2, 3}, {oTeam.GetDefDepth(1), oTeam.GetDefAssign(1), oTeam.GetDefMatchup(1)})
        Assert.Contains("""usecoach"":false,""offstrat"":3,""defstrat"":2,""def1"":" & p1, Act("call returnItems"))
    End Sub

    <Fact>
    Public Sub DevelopmentInstructionIsGivenAndADuplicateRefused()
        Dim oPlayer As clsPlayer = PlayerList.Item(TeamList.Item(8).GetDepthChart(4))
        Dim n As Integer = SuggestionList.Count
        Dim iCS As Integer = oPlayer.GetPrefCS(2), iPull As Integer = oPlayer.GetPrefPullUp(2)
        ' The instruction moves up to 5 points of position-2 preference from pull-up to
        ' catch-and-shoot, never more than the pull-up value holds. A pull-up of 3 shifts 3 and
        ' ends at 0; a pull-up of 12 shifts 5 and ends at 7.
        Dim iShift As Integer = Math.Min(5, iPull)
        AsCommissioner()
        Open("strategy.html", 8)
        Act("set player " & oPlayer.PlayerID, "set length 3", "set instruct 2", "set expense 3", "press AddInstruction")
        Assert.Equal(n + 1, SuggestionList.Count)
        With SuggestionList.Item(n + 1)
            ' With length 3 the stored Length is 21, and the list shows an end date 21 days after
            ' today.
            Assert.Equal({oPlayer.PlayerID, 21, 23, 8}, {.Player, .Length, .SuggestionID, .TeamID})
        End With
        Assert.Equal({iCS + iShift, iPull - iShift}, {oPlayer.GetPrefCS(2), oPlayer.GetPrefPullUp(2)})
        Assert.Contains(" - ends " & ConvertDate(League.GameDate + 21), Act("press ShowPlayer", "show #instructionlist"))
        ' The same player and instruction at a different expense counts as a duplicate, is refused
        ' with a toast, and adds no suggestion.
        Assert.Contains(Toast("You have already assigned this instruction to this player!"), Act("set expense 4", "press AddInstruction"))
        Assert.Equal(n + 1, SuggestionList.Count)
    End Sub

#End Region

#Region "Options and help"

    <Fact>
    Public Sub EveryLeagueOptionIsSaved()
        ' The options handler is called directly to read the page items as a dictionary, while the
        ' changes go through the host buttons.
        Dim oOptions As New options
        ' Each pair is a button suffix and its key in the page items. "Milestones" is read back as
        ' "ignoremilestones".
        Dim sFlags(,) As String = {{"InjuryStop", "injurystop"}, {"EmailStop", "emailstop"}, {"PriorDay", "priorday"}, {"AutoSim", "autosim"},
            {"AutoSave", "autosave"}, {"GameLogs", "gamelogs"}, {"SummerInjuries", "summerinjuries"}, {"DashboardNames", "dashboardnames"},
            {"Milestones", "ignoremilestones"}, {"AutoDepth", "autodepth"}, {"AutoManage", "automanage"}, {"AutoOffseason", "autooffseason"},
            {"IncreaseCap", "increasecap"}, {"TradeRestrictions", "traderestrictions"}, {"AllowForeign", "allowforeign"}, {"AllowHS", "allowhs"}, {"CBLink", "cblink"}}
        AsUser()
        Act("go options.html")
        Dim dBefore As Dictionary(Of String, Object) = oOptions.loadPageItems(webui, Fields())
        ' each switch is turned over and back: the page reads the new value, then the league is as it was
        For k As Integer = 0 To sFlags.GetLength(0) - 1
            ' Each switch is sent its opposite and then its original value, so the league ends as
            ' it began.
            For Each bVal As Boolean In {Not CBool(dBefore(sFlags(k, 1))), CBool(dBefore(sFlags(k, 1)))}
                Act("set bVal " & bVal, "press Update" & sFlags(k, 0))
                Assert.Equal(bVal, oOptions.loadPageItems(webui, Fields())(sFlags(k, 1)))
            Next
        Next
        ' The DisableTrades button stores the opposite of bVal. Sending the current value first
        ' reads back its negation, and the second send puts it back. With trades starting off,
        ' sending False reads True, then sending True reads False.
        For Each bVal As Boolean In {CBool(dBefore("disabletrades")), Not CBool(dBefore("disabletrades"))}
            Act("set bVal " & bVal, "press UpdateDisableTrades")
            Assert.Equal(Not bVal, oOptions.loadPageItems(webui, Fields())("disabletrades"))
        Next
        ' Sets sim style, lottery style, injury factor, three-point factor and pace adjustment,
        ' then restores each from the values read at the start.
        Act("set iVal 2", "press UpdateSimStyle", "set iVal 3", "press UpdateLotteryStyle", "set injuryfactor 80", "press UpdateInjuryFactor",
            "set threefactor 120", "press UpdateThreeFactor", "set paceadj -4", "press UpdatePaceAdjustment")
        Dim d As Dictionary(Of String, Object) = oOptions.loadPageItems(webui, Fields())
        Assert.Equal({2, 3, 80, 120, -4}, {CInt(d("simstyle")), CInt(d("lotterystyle")), CInt(d("injuryfactor")), CInt(d("threefactor")), CInt(d("paceadjustment"))})
        Act("set iVal " & dBefore("simstyle"), "press UpdateSimStyle", "set iVal " & dBefore("lotterystyle"), "press UpdateLotteryStyle",
            "set injuryfactor " & dBefore("injuryfactor"), "press UpdateInjuryFactor", "set threefactor " & dBefore("threefactor"), "press UpdateThreeFactor",
            "set paceadj " & dBefore("paceadjustment"), "press UpdatePaceAdjustment")
    End Sub

    <Fact>
    Public Sub CollegeGameLeagueIsLinkedAndUnlinkedOnCancel()
        AsUser()
        ' Turning the link on sets UseOutsideRookies before any path is chosen.
        Act("go options.html", "set bVal true", "press UpdateCBLink")
        Assert.True(League.UseOutsideRookies)
        ' "answer" supplies the file chosen in the dialog. The stored path keeps the folder named
        ' after the file without its extension, ending in "\", and the page shows it with "/".
        Dim s As String = Act("answer /leagues/college/mylg.cbb", "press ChangeLink", "show #ddscblink")
        Assert.Equal("/leagues/college/mylg\", League.GetDDSCBPath)
        Assert.Matches("#ddscblink:\s*/leagues/college/mylg/", s)
        Assert.Matches("#ddscblink:\s*/leagues/college/mylg/", Act("go options.html", "press PageItems", "show #ddscblink"))
        ' The second ChangeLink gets no answer, which counts as cancelling: the link is dropped
        ' and the path becomes "none".
        Act("press ChangeLink")
        Assert.False(League.UseOutsideRookies)
        Assert.Equal("none", League.GetDDSCBPath)
    End Sub

    <Fact>
    Public Sub HelpIgnoresAChoiceItHasNoLinkFor()
        AsUser()
        Dim s As String = Act("go help.html")
        ' Help offers choices 1 to 8. Asking for 9 must run without any error line, which Act
        ' checks.
        For i As Integer = 1 To 8
            Assert.Contains("Help {""i"":" & i & "}", s)
        Next
        Act("call loadHelp {""i"":9}")
    End Sub

#End Region

#Region "Commissioner's office and editors"

    <Fact>
    Public Sub CommissionerSetsTheLeagueRules()
        Dim lCap As Long = League.SalaryCap, lLux As Long = League.LuxuryCap
        AsCommissioner()
        Try
            ' b1 true and b4 false switch on all four roster rules and set rating mode 2, which
            ' the page items report as "hundred". The caps are restored in Finally.
            Act("set b1 true", "set b4 false", "set i1 120000000", "set i2 150000000", "press UpdateOptions")
            Assert.True(League.ConsecutivePicksRule And League.ThirtyDayRule And League.SixtyDayRule And League.NinetyDayRule)
            Assert.Equal({120000000L, 150000000L, 2L}, {CLng(League.SalaryCap), CLng(League.LuxuryCap), CLng(League.RatingMode)})
            Assert.Contains("""traderest"":true,""ratingmode"":""hundred"",""salcap"":120000000,""luxcap"":150000000", Act("press PageItems"))
            ' Reversing b1 and b4 turns the consecutive picks rule off and sets rating mode 1.
            Act("set b1 false", "set b4 true", "press UpdateOptions")
            Assert.False(League.ConsecutivePicksRule)
            Assert.Equal(1, CInt(League.RatingMode))
        Finally
            League.SalaryCap = lCap : League.LuxuryCap = lLux
        End Try
    End Sub

    <Fact>
    Public Sub CapsThatAreNotNumbersOrTooLargeFallBackToTheDefaults()
        Dim lCap As Long = League.SalaryCap, lLux As Long = League.LuxuryCap
        AsCommissioner()
        Try
            ' "lots" is not a number and 2,000,000,000 is too large, so both caps fall back to the
            ' defaults checked below.
            Act("set i1 lots", "set i2 2000000000", "press UpdateOptions")
            Assert.Equal({112414000L, 136606000L}, {CLng(League.SalaryCap), CLng(League.LuxuryCap)})
        Finally
            League.SalaryCap = lCap : League.LuxuryCap = lLux
        End Try
    End Sub

    <Fact>
    Public Sub CommissionerEditsTheContractTables()
        Dim iMin As Integer = League.GetLeagueMin(3), iMax As Integer = League.GetLeagueMax(10), iRookie As Integer = League.GetRookie(5)
        AsCommissioner()
        Try
            ' The key names the table and index: min3 is minimum contract 3, max10 maximum 10 and
            ' r5 rookie scale 5. EditContract shows the current value, and UpdateContract stores
            ' i1. All three are restored in Finally.
            Assert.Contains("""contract"":" & iMin, Act("set s1 min3", "press EditContract"))
            Act("set i1 1500000", "press UpdateContract")
            Assert.Equal(1500000, League.GetLeagueMin(3))
            Assert.Contains("""contract"":" & iMax, Act("set s1 max10", "press EditContract"))
            Act("set i1 40000000", "press UpdateContract")
            Assert.Equal(40000000, League.GetLeagueMax(10))
            Assert.Contains("""contract"":" & iRookie, Act("set s1 r5", "press EditContract"))
            Act("set i1 999999", "press UpdateContract")
            Assert.Equal(999999, League.GetRookie(5))
        Finally
            League.SetLeagueMin(iMin, 3) : League.SetLeagueMax(iMax, 10) : League.SetRookie(iRookie, 5)
        End Try
    End Sub

    <Fact>
    Public Sub CommissionerAddsAssignsAndRemovesAHumanGM()
        AsCommissioner()
        ' The new GM is appended as the last entry of NonPlayerList. A First_Last.coa file is
        ' written to the save's folder and an owner database is opened under his id.
        Dim s As String = Act("set s1 Gina", "set s2 Mann", "press UpdateNewGM", "show #ddgmselect")
        Dim oGM As clsNonPlayer = NonPlayerList.Item(NonPlayerList.Count)
        Assert.Equal("Gina Mann", oGM.GetFirstName & " " & oGM.GetLastName)
        Assert.True(oGM.IsHuman And oGM.IsGM)
        Assert.True(File.Exists(Path.Combine(Saves, League.GetSaveName(0), "Gina_Mann.coa")))
        Assert.True(g_ownerDB.ContainsKey(oGM.NonPlayerID))
        Assert.Matches("#ddgmselect:[\s\S]*Gina Mann", s)
        ' A new human GM starts with the password "password" and no team. UpdateHumanPW replaces
        ' it.
        Assert.Contains("""password"":""password"",""teamid"":0", Act("set i1 " & oGM.NonPlayerID, "press Human"))
        Assert.Contains("""password"":""secret""", Act("set s1 secret", "press UpdateHumanPW", "press Human"))
        Dim iOldGM As Integer = TeamList.Item(20).GMID
        ' Assigning him to team 20 replaces its GM, leaves the old GM without a team and marks
        ' team 20 as human owned.
        Assert.Contains("""ok"":true,""msg"":""Mann has been assigned to the " & TeamList.Item(20).GetTeamName & """", Act("set i2 20", "press UpdateChangeTeam"))
        Assert.Equal({oGM.NonPlayerID, 20, 0}, {TeamList.Item(20).GMID, oGM.TeamID, NonPlayerList.Item(iOldGM).TeamID})
        Assert.True(TeamList.Item(20).HumanOwned)
        ' RemoveHuman clears the GM's human flag and the team's human ownership.
        Act("press RemoveHuman")
        Assert.False(oGM.IsHuman)
        Assert.False(TeamList.Item(20).HumanOwned)
    End Sub

    <Fact>
    Public Sub AssigningAGMWithoutATeamOrToASecondTeamIsRefused()
        AsCommissioner()
        Act("set s1 Hal", "set s2 Berg", "press UpdateNewGM")
        Dim oGM As clsNonPlayer = NonPlayerList.Item(NonPlayerList.Count)
        ' i2 0 means no team was chosen, so the assignment is refused.
        Assert.Contains("""ok"":false,""msg"":""You did not select a team to assign this GM to!""", Act("set i1 " & oGM.NonPlayerID, "set i2 0", "press UpdateChangeTeam"))
        Act("set i2 22", "press UpdateChangeTeam")
        ' Once he is GM of team 22, assigning him to 23 is refused with a message naming team 22,
        ' and his team does not change.
        Assert.Contains("""ok"":false,""msg"":""Berg is already the GM of the " & TeamList.Item(22).GetTeamName & """", Act("set i2 23", "press UpdateChangeTeam"))
        Assert.Equal(22, oGM.TeamID)
        Act("press RemoveHuman")
    End Sub

    <Fact>
    Public Sub AGMNameWithPathCharactersIsRefused()
        Dim n As Integer = NonPlayerList.Count
        AsCommissioner()
        ' Calls Execute directly rather than Act, because this output is expected to carry the
        ' exception raised for a name with path characters. No GM is added.
        Assert.Contains("System.ArgumentException: The GM name cannot contain path characters.", webui.Execute("set s1 ../../x") & webui.Execute("set s2 y") & webui.Execute("press UpdateNewGM"))
        Assert.Equal(n, NonPlayerList.Count)
    End Sub

    <Fact>
    Public Sub CoachIsEditedAndANewOneAdded()
        Dim oEdit As New editcoach
        Dim iCoach As Integer = TeamList.Item(24).GetCoachID(2)
        AsCommissioner()
        Assert.Contains("=== page editcoach.html", Act("press EditCoach"))
        ' The editor is called directly. loadEditCoach returns the coach's current values, and
        ' those are copied into the save fields so that only the chosen fields change.
        Dim d As Dictionary(Of String, Object) = oEdit.loadEditCoach(webui, Fields("i1", iCoach))
        ' i1 is the level, i2 the age and i3 the style. The rest carry the coach's current
        ' country, names, flags, personality and greed.
        Dim oSave As Dictionary(Of String, Object) = Fields("i0", d("country"), "i1", 2, "s1", d("first"), "s2", "Renamed", "i2", 61, "b1", d("gm"), "b2", d("coach"), "i3", 2, "i4", d("pers"), "i5", d("greed"))
        ' Philosophies 1 to 8 go to i6 to i13.
        For k As Integer = 1 To 8
            oSave("i" & (k + 5)) = d("phil" & k)
        Next
        Dim sEvals() As String = {"evaloff", "evaldef", "evalpot", "strategy", "devplayers"}
        ' Each evaluation goes to i14 to i18 and its "p" value to i19 to i23. For example, evaloff
        ' goes to i14 and evaloffp to i19.
        For k As Integer = 0 To 4
            oSave("i" & (k + 14)) = d(sEvals(k))
            oSave("i" & (k + 19)) = d(sEvals(k) & "p")
        Next
        ' Overriding i14 changes only the offensive evaluation, which must read 88, while evaldef
        ' keeps its loaded value.
        oSave("i14") = 88
        oEdit.loadSaveCoach(webui, oSave)
        With NonPlayerList.Item(iCoach)
            Assert.Equal({"Renamed", d("first")}, {.GetLastName, .GetFirstName})
            Assert.Equal({61, 2, 2, 88, CInt(d("evaldef"))}, {.Age, .CoachLevel, .CoachStyle, .GetEvalOff(1), .GetEvalDef(1)})
        End With
        ' loadNewCoach appends a coach and returns his id, which must equal the new list count.
        Dim iNew As Integer = oEdit.loadNewCoach(webui, Fields())("npid")
        Assert.Equal(NonPlayerList.Count, iNew)
        Assert.True(NonPlayerList.Item(iNew).IsCoach)
        Assert.Contains(NonPlayerList.Item(iNew).GetLastName & ", " & NonPlayerList.Item(iNew).GetFirstName, Act("show #ddselectnp"))
    End Sub

    <Fact>
    Public Sub PlayerIsEditedAndANewOneAdded()
        Dim oEdit As New editplayer
        Dim oPlayer As clsPlayer = PlayerList.Item(TeamList.Item(25).GetCurrentPlayers(1))
        AsCommissioner()
        Act("go commishoffice.html", "press EditPlayer")
        ' Listing team 25's players puts the chosen player, as "Last, First", in the player
        ' dropdown.
        Assert.Contains(oPlayer.GetLastName & ", " & oPlayer.GetFirstName, Act("set i1 25", "press TeamPlayers", "show #ddselectpyr"))
        Dim d As Dictionary(Of String, Object) = oEdit.loadEditPlayer(webui, Fields("i1", oPlayer.PlayerID))
        ' i2 age, i3 jersey and i5 to i7 height and weight carry the loaded values; only the last
        ' name and the jersey number are changed.
        Dim oSave As Dictionary(Of String, Object) = Fields("p1", d("personality"), "i1", d("country"), "s1", d("first"), "s2", "Edited", "i2", d("age"), "i3", 44,
            "i4", d("pos"), "s3", d("college"), "i5", d("feet"), "i6", d("inch"), "i7", d("wt"), "bInjured", d("injured"))
        Dim sKeys() As String = {"pspass", "psdrvpas", "psdrvsht", "pspost", "pspull", "pscs", "frpost", "frmid", "frcor", "fratb", "dunkrate",
            "fgra", "fgitp", "fgmid", "fgcor", "fgatb", "ft", "scr", "pas", "hdl", "orb", "drb", "blk", "stl", "def", "drfl", "iq"}
        ' The 27 keys go to i8 to i34 in order. From fgra (k=11) on, each "p" value also goes to
        ' i(k+24), so fgra's lands in i35 and iq's in i50.
        For k As Integer = 0 To sKeys.Length - 1
            oSave("i" & (k + 8)) = d(sKeys(k))
            If k >= 11 Then oSave("i" & (k + 24)) = d(sKeys(k) & "p")
        Next
        ' i25 is key 17, "scr", so scoring must read 91 while passing keeps its loaded value.
        oSave("i25") = 91
        oEdit.loadSavePlayer(webui, oSave)
        Assert.Equal("Edited", oPlayer.GetLastName)
        Assert.Equal({44, 91, CInt(d("pas"))}, {oPlayer.JerseyNum, oPlayer.GetScoring(1), oPlayer.GetPassing(1)})
        ' Saving recomputes the player's credits, which must match CalcCredits for the edited
        ' player.
        Assert.Equal(CalcCredits(oPlayer.PlayerID), oPlayer.Credits)
        ' loadNewPlayer appends a player whose id equals the new list count and his own PlayerID.
        Dim iNew As Integer = oEdit.loadNewPlayer(webui, Fields())("pid")
        Assert.Equal(PlayerList.Count, iNew)
        Assert.Equal(iNew, PlayerList.Item(iNew).PlayerID)
    End Sub

#End Region

End Class
