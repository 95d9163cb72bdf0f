' Turns the league's day counter into calendar dates and drives the daily flow of a season from
' it. Day 1 is June 20 of League.SeasonID and day 365 is June 19 of the next year, with no leap
' day. The four date converters share one month table and differ only in output format. GetToday,
' GetStage, GetAdvance, GetPlaySim, GetAlertCount and GetAlerts all read League.GameDate, so
' League must be assigned before any of them is called. GetStage also looks up the loaded user in
' NonPlayerList through UserLoaded and writes SkipStage as a side effect, and the two alert
' functions share sFAAlert during free agency.
Partial Module ModGlobals
    ''' <summary>
    ''' Index of the current user in NonPlayerList. At zero, GetStage never looks the user up, and
    ''' GetAdvance falls back to the rules that apply when no user is loaded.
    ''' </summary>
    Public UserLoaded As Integer
    ''' <summary>
    ''' GetStage sets this only when UserLoaded is above zero. It is reset to False first, then set
    ''' True when the day's stage does not apply to the loaded user's team or GM status.
    ''' </summary>
    Public SkipStage As Boolean
    Public League As clsLeague
    Public NonPlayerList As clsNonPlayerList
    ''' <summary>
    ''' Free-agency message text. On days 28 to 46, a non-empty value makes GetAlertCount return 1
    ''' and GetAlerts show it after a bell icon. An empty value gives no alert.
    ''' </summary>
    Public sFAAlert As String

    ''' <summary>
    ''' Returns M/D/YY for a season day. Days above 365 move back one year and add one to the
    ''' printed year, so day 370 with SeasonID 2022 gives "6/24/23". Day 0 gives June 19 of
    ''' SeasonID, and negative days give an empty string.
    ''' </summary>
    Public Function ConvertDate(ByVal intDay As Integer) As String
        Dim intWDay As Integer
        Dim intMonth As Integer
        Dim sYear As String
        Dim sDate As String
        Dim bNextYear As Boolean

        bNextYear = False

        ' After this step intDay is matched against a single season's table, and bNextYear carries
        ' the removed year into the year choice below.
        If intDay > 365 Then
            bNextYear = True
            intDay = intDay - 365
        End If

        If intDay > 0 Then
            ' Each bound is the last season day of a month: June 20 to 30 is days 1 to 11, July
            ' ends at 42, and December ends at 195, followed by January through May and June 1 to
            ' 19. February is always 28 days (227 to 254). The day of the month is intDay minus
            ' the previous bound, or intDay plus 19 in the first June block.
            If intDay <= 11 Then
                intWDay = intDay + 19
                intMonth = 6
            ElseIf intDay <= 42 Then
                intWDay = intDay - 11
                intMonth = 7
            ElseIf intDay <= 73 Then
                intWDay = intDay - 42
                intMonth = 8
            ElseIf intDay <= 103 Then
                intWDay = intDay - 73
                intMonth = 9
            ElseIf intDay <= 134 Then
                intWDay = intDay - 103
                intMonth = 10
            ElseIf intDay <= 164 Then
                intWDay = intDay - 134
                intMonth = 11
            ElseIf intDay <= 195 Then
                intWDay = intDay - 164
                intMonth = 12
            ElseIf intDay <= 226 Then
                intWDay = intDay - 195
                intMonth = 1
            ElseIf intDay <= 254 Then
                intWDay = intDay - 226
                intMonth = 2
            ElseIf intDay <= 285 Then
                intWDay = intDay - 254
                intMonth = 3
            ElseIf intDay <= 315 Then
                intWDay = intDay - 285
                intMonth = 4
            ElseIf intDay <= 346 Then
                intWDay = intDay - 315
                intMonth = 5
            ElseIf intDay <= 365 Then
                intWDay = intDay - 346
                intMonth = 6
            End If

            ' June 20 to December 31 (days 1 to 195) take SeasonID; January 1 to June 19 take
            ' SeasonID + 1. Example with SeasonID 2022: day 200 is January 5, shown as
            ' "1/5/23".
            If intDay <= 195 Then
                If bNextYear = False Then
                    sYear = League.SeasonID
                Else
                    sYear = League.SeasonID + 1
                End If
                ' Right(sYear, 2) keeps only the last two digits of the year, so 2022 prints as
                ' 22.
                sDate = CStr(intMonth) & "/" & CStr(intWDay) & "/" & Right(sYear, 2)
            Else
                If bNextYear = False Then
                    ' From January on, the calendar year is one past the season's start year, and
                    ' one more again when the day was shifted above.
                    sYear = League.SeasonID + 1
                Else
                    sYear = League.SeasonID + 2
                End If
                sDate = CStr(intMonth) & "/" & CStr(intWDay) & "/" & Right(sYear, 2)
            End If
        ElseIf intDay = 0 Then
            'New season
            sYear = League.SeasonID
            ' Day 0 is the eve of day 1 and always uses SeasonID itself, with no next-year check.
            sDate = "6/19/" & Right(sYear, 2)
        Else
            sDate = ""
        End If

        Return sDate

    End Function

    ''' <summary>
    ''' Uses the same month table as ConvertDate but returns only M/D, with no year and no shift for
    ''' days above 365. Day 200 gives "1/5", day 0 gives "6/19", and negative days give an empty
    ''' string.
    ''' </summary>
    Public Function ConvertShortDate(ByVal intDay As Integer) As String
        Dim intWDay As Integer
        Dim intMonth As Integer

        Dim sDate As String

        If intDay > 0 Then
            If intDay <= 11 Then
                intWDay = intDay + 19
                intMonth = 6
            ElseIf intDay <= 42 Then
                intWDay = intDay - 11
                intMonth = 7
            ElseIf intDay <= 73 Then
                intWDay = intDay - 42
                intMonth = 8
            ElseIf intDay <= 103 Then
                intWDay = intDay - 73
                intMonth = 9
            ElseIf intDay <= 134 Then
                intWDay = intDay - 103
                intMonth = 10
            ElseIf intDay <= 164 Then
                intWDay = intDay - 134
                intMonth = 11
            ElseIf intDay <= 195 Then
                intWDay = intDay - 164
                intMonth = 12
            ElseIf intDay <= 226 Then
                intWDay = intDay - 195
                intMonth = 1
            ElseIf intDay <= 254 Then
                intWDay = intDay - 226
                intMonth = 2
            ElseIf intDay <= 285 Then
                intWDay = intDay - 254
                intMonth = 3
            ElseIf intDay <= 315 Then
                intWDay = intDay - 285
                intMonth = 4
            ElseIf intDay <= 346 Then
                intWDay = intDay - 315
                intMonth = 5
            ElseIf intDay <= 365 Then
                intWDay = intDay - 346
                intMonth = 6
            End If

            sDate = CStr(intMonth) & "/" & CStr(intWDay)
        ElseIf intDay = 0 Then
            sDate = "6/19"
        Else
            sDate = ""
        End If

        Return sDate

    End Function
    ''' <summary>
    ''' Builds a long date such as "October 17, 2022" for day 120 with SeasonID 2022. Days 196 and
    ''' later use SeasonID + 1. Unlike the other converters, day 0 and negative days return a single
    ''' space rather than a date or an empty string, and days above 365 are not shifted.
    ''' </summary>
    Public Function ConvertFullDate(ByVal intDay As Integer, Optional ByVal bCaps As Boolean = False) As String
        Dim intWDay As Integer
        Dim intMonth As Integer
        Dim sDate As String

        Dim sMonth As String = ""

        If intDay > 0 Then
            If intDay <= 11 Then
                intWDay = intDay + 19
                intMonth = 6
            ElseIf intDay <= 42 Then
                intWDay = intDay - 11
                intMonth = 7
            ElseIf intDay <= 73 Then
                intWDay = intDay - 42
                intMonth = 8
            ElseIf intDay <= 103 Then
                intWDay = intDay - 73
                intMonth = 9
            ElseIf intDay <= 134 Then
                intWDay = intDay - 103
                intMonth = 10
            ElseIf intDay <= 164 Then
                intWDay = intDay - 134
                intMonth = 11
            ElseIf intDay <= 195 Then
                intWDay = intDay - 164
                intMonth = 12
            ElseIf intDay <= 226 Then
                intWDay = intDay - 195
                intMonth = 1
            ElseIf intDay <= 254 Then
                intWDay = intDay - 226
                intMonth = 2
            ElseIf intDay <= 285 Then
                intWDay = intDay - 254
                intMonth = 3
            ElseIf intDay <= 315 Then
                intWDay = intDay - 285
                intMonth = 4
            ElseIf intDay <= 346 Then
                intWDay = intDay - 315
                intMonth = 5
            ElseIf intDay <= 365 Then
                intWDay = intDay - 346
                intMonth = 6
            End If

            If intMonth = 1 Then
                sMonth = "January"
            ElseIf intMonth = 2 Then
                sMonth = "February"
            ElseIf intMonth = 3 Then
                sMonth = "March"
            ElseIf intMonth = 4 Then
                sMonth = "April"
            ElseIf intMonth = 5 Then
                sMonth = "May"
            ElseIf intMonth = 6 Then
                sMonth = "June"
            ElseIf intMonth = 7 Then
                sMonth = "July"
            ElseIf intMonth = 8 Then
                sMonth = "August"
            ElseIf intMonth = 9 Then
                sMonth = "September"
            ElseIf intMonth = 10 Then
                sMonth = "October"
            ElseIf intMonth = 11 Then
                sMonth = "November"
            ElseIf intMonth = 12 Then
                sMonth = "December"
            End If

            ' bCaps upper-cases only the month name, giving "OCTOBER 17, 2022".
            If bCaps = True Then
                sMonth = UCase(sMonth)
            End If

            ' The year switches at the same December 31 boundary (day 195) as in ConvertDate.
            If intDay <= 195 Then
                sDate = sMonth & " " & intWDay & ", " & League.SeasonID
            Else
                ' In VB, + binds tighter than &, so SeasonID + 1 is added as a number before it is
                ' joined to the text.
                sDate = sMonth & " " & intWDay & ", " & League.SeasonID + 1
            End If

        Else
            sDate = " "
        End If

        Return sDate

    End Function
    ''' <summary>
    ''' Returns MMDD with both parts padded to two digits and no year. Day 120 gives "1017" and day
    ''' 200 gives "0105". Day 0 gives "0619", and negative days give an empty string.
    ''' </summary>
    Public Function ConvertLogDate(ByVal intDay As Integer) As String
        Dim intWDay As Integer
        Dim intMonth As Integer
        Dim sDate As String

        If intDay > 0 Then
            If intDay <= 11 Then
                intWDay = intDay + 19
                intMonth = 6
            ElseIf intDay <= 42 Then
                intWDay = intDay - 11
                intMonth = 7
            ElseIf intDay <= 73 Then
                intWDay = intDay - 42
                intMonth = 8
            ElseIf intDay <= 103 Then
                intWDay = intDay - 73
                intMonth = 9
            ElseIf intDay <= 134 Then
                intWDay = intDay - 103
                intMonth = 10
            ElseIf intDay <= 164 Then
                intWDay = intDay - 134
                intMonth = 11
            ElseIf intDay <= 195 Then
                intWDay = intDay - 164
                intMonth = 12
            ElseIf intDay <= 226 Then
                intWDay = intDay - 195
                intMonth = 1
            ElseIf intDay <= 254 Then
                intWDay = intDay - 226
                intMonth = 2
            ElseIf intDay <= 285 Then
                intWDay = intDay - 254
                intMonth = 3
            ElseIf intDay <= 315 Then
                intWDay = intDay - 285
                intMonth = 4
            ElseIf intDay <= 346 Then
                intWDay = intDay - 315
                intMonth = 5
            ElseIf intDay <= 365 Then
                intWDay = intDay - 346
                intMonth = 6
            End If

            ' The "00" format pads single digits, so day 351 (June 5) gives "0605".
            sDate = Format(intMonth, "00") & Format(intWDay, "00")

        ElseIf intDay = 0 Then
            sDate = "0619"
        Else
            sDate = ""
        End If

        Return sDate

    End Function
    ''' <summary>
    ''' Puts the weekday in front of ConvertFullDate's long date. The weekday is GameDate modulo 7,
    ''' with remainder 0 as Monday. Day 120 leaves remainder 1, so with SeasonID 2022 it reads
    ''' "Tuesday, October 17, 2022".
    ''' </summary>
    Public Function GetToday() As String
        Dim sOut As String

        Dim intWeek As Integer

        Dim sDay As String = ""
        Dim intDay As Integer

        ' Int floors the floating result of /, so intWeek * 7 is the largest multiple of 7 not
        ' above GameDate. For non-negative days, intDay is then 0 to 6.
        intWeek = Int(League.GameDate / 7)
        intDay = League.GameDate - (intWeek * 7)

        If intDay = 6 Then
            'Sunday
            sDay = "Sunday"
        ElseIf intDay = 0 Then
            'Monday
            sDay = "Monday"
        ElseIf intDay = 1 Then
            'Tuesday
            sDay = "Tuesday"
        ElseIf intDay = 2 Then
            'Wednesday
            sDay = "Wednesday"
        ElseIf intDay = 3 Then
            'Thursday
            sDay = "Thursday"
        ElseIf intDay = 4 Then
            'Friday
            sDay = "Friday"
        ElseIf intDay = 5 Then
            'Saturday
            sDay = "Saturday"
        End If

        ' On day 0, ConvertFullDate returns a single space, so the output there is "Monday, "
        ' followed by that space.
        Dim sDate As String = ConvertFullDate(League.GameDate, False)
        sOut = sDay & ", " & sDate
        Return sOut

    End Function

    ''' <summary>
    ''' Maps GameDate to the stage label for the day and, for a loaded user, sets SkipStage.
    ''' Branches are tested in order, with the single days 0, 107, 108 and 119 and the season range
    ''' 120 to 352 checked first. Days with no branch, such as 1, 10, 47 to 102, 109 to 118 or 364,
    ''' return an empty string.
    ''' </summary>
    Public Function GetStage() As String
        Dim sStage As String = ""

        If League.GameDate = 0 Then
            sStage = "FANTASY DRAFT"
        ElseIf League.GameDate = 107 Then
            sStage = "D-LEAGUE ASSIGN"
        ElseIf League.GameDate = 108 Then
            sStage = "D-LEAGUE DRAFT"
        ElseIf League.GameDate = 119 Then
            ' Names next year's class: SeasonID 2022 gives "2023 DRAFT CLASS". The + runs before
            ' the &.
            sStage = League.SeasonID + 1 & " DRAFT CLASS"
        ElseIf League.GameDate >= 120 And League.GameDate <= 352 Then
            sStage = "SEASON"
        ElseIf League.GameDate = 353 Then
            sStage = "DRAFT LOTTERY"
        ElseIf League.GameDate = 363 Then
            sStage = "VIEW AWARDS"
        ElseIf League.GameDate >= 2 And League.GameDate <= 5 Then
            sStage = "COACH HIRE"
        ElseIf League.GameDate >= 6 And League.GameDate <= 7 Then
            ' Days 6 and 7 depend on the user's team. A loaded user with TeamID above 32 keeps the
            ' COACH HIRE label on both days. No user, or a TeamID of 32 or below, gives a blank
            ' label on day 6 and ROOKIE COMBINE on day 7.
            If UserLoaded = 0 Then
                If League.GameDate = 6 Then
                    sStage = "" 'make blank so there's no "hiring" during hireing week but the person is a nonplayer
                ElseIf League.GameDate = 7 Then
                    sStage = "ROOKIE COMBINE"
                End If
            Else
                If NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
                    If League.GameDate = 6 Then
                        sStage = "" 'make blank so there's no "hiring" during hireing week but the person is a nonplayer
                    ElseIf League.GameDate = 7 Then
                        sStage = "ROOKIE COMBINE"
                    End If
                Else
                    sStage = "COACH HIRE"
                End If
            End If

        ElseIf League.GameDate = 8 Then
            sStage = "WORKOUTS"
        ElseIf League.GameDate = 9 Then
            sStage = "COLLEGE DRAFT"
        ElseIf League.GameDate = 11 Then
            sStage = "CONTRACTS"
        ElseIf League.GameDate = 12 Then
            sStage = "SCHEDULING"
        ElseIf League.GameDate = 13 Then
            sStage = "INVITE PLAYERS"
        ElseIf League.GameDate >= 14 And League.GameDate <= 26 Then
            sStage = "SUMMER LEAGUE"
        ElseIf League.GameDate >= 27 And League.GameDate <= 46 Then
            sStage = "FREE AGENTS"
        ElseIf League.GameDate = 103 Then
            sStage = "ROOKIE OPTIONS"
        ElseIf League.GameDate = 106 Then
            sStage = "TRAINING CAMP"
        End If

        ' SkipStage is recomputed only when a user is loaded. With UserLoaded at zero, it keeps
        ' whatever value it last had.
        If UserLoaded > 0 Then

            SkipStage = False

            ' VB's Or and And evaluate every operand, so each test below fetches the NonPlayerList
            ' item once per reference.
            If League.GameDate >= 2 And League.GameDate <= 5 Then
                ' Coach hire days 2 to 5 are kept only for a GM whose TeamID is 1 to 32. Any other
                ' user has them skipped.
                If NonPlayerList.Item(UserLoaded).TeamID <= 0 Or NonPlayerList.Item(UserLoaded).TeamID > 32 Or NonPlayerList.Item(UserLoaded).IsGM = False Then
                    SkipStage = True
                End If
            ElseIf League.GameDate >= 6 And League.GameDate <= 7 Then
                ' Days 6 and 7 reverse the team test: they are kept only for a GM whose TeamID is
                ' above 32, the same users given the COACH HIRE label above.
                If NonPlayerList.Item(UserLoaded).TeamID <= 32 Or NonPlayerList.Item(UserLoaded).IsGM = False Then
                    SkipStage = True
                End If
            ElseIf League.GameDate = 8 Then
                ' Workout day 8 follows the same rule as days 2 to 5: only a GM with TeamID 1 to
                ' 32 keeps it.
                If NonPlayerList.Item(UserLoaded).TeamID <= 0 Or NonPlayerList.Item(UserLoaded).TeamID > 32 Or NonPlayerList.Item(UserLoaded).IsGM = False Then
                    SkipStage = True
                End If
            ElseIf League.GameDate >= 27 And League.GameDate <= 46 Then
                ' Free agency days 27 to 46 are skipped for non-GMs, for TeamID 0 or below and for
                ' TeamID 33 to 64. A GM with TeamID 1 to 32, or above 64, keeps them.
                If NonPlayerList.Item(UserLoaded).TeamID <= 0 Or (NonPlayerList.Item(UserLoaded).TeamID > 32 And NonPlayerList.Item(UserLoaded).TeamID <= 64) Or NonPlayerList.Item(UserLoaded).IsGM = False Then
                    SkipStage = True
                End If
            ElseIf League.GameDate >= 108 And League.GameDate <= 117 Then
                ' Days 108 to 117 keep the stage for TeamID 33 to 64, whether or not the user is a
                ' GM.
                If NonPlayerList.Item(UserLoaded).TeamID <= 32 Or NonPlayerList.Item(UserLoaded).TeamID > 64 Then
                    SkipStage = True
                End If
            End If
        End If

        Return sStage

    End Function

    ''' <summary>
    ''' Tells whether the advance option is enabled today. When League.IsMPLeague is True and a user
    ''' is loaded, it is enabled only on days 2 to 8, 27 to 46 and 106. Otherwise it is disabled on
    ''' days 14 to 26 and 120 to 352 and enabled on every other day, the exact opposite of
    ''' GetPlaySim.
    ''' </summary>
    Public Function GetAdvance() As Boolean
        Dim bGetAdvance As Boolean

        If League.IsMPLeague = True And UserLoaded > 0 Then
            ' And binds tighter than Or in VB, so each range stands as its own term. Days 2 to 7
            ' and day 8 together form the block 2 to 8.
            If League.GameDate >= 2 And League.GameDate <= 7 Or League.GameDate = 8 Or League.GameDate >= 27 And League.GameDate <= 46 Or League.GameDate = 106 Then
                bGetAdvance = True
            Else
                bGetAdvance = False
            End If
        ElseIf League.GameDate >= 14 And League.GameDate <= 26 Or League.GameDate >= 120 And League.GameDate <= 352 Then
            bGetAdvance = False
        Else
            bGetAdvance = True
        End If

        Return bGetAdvance

    End Function

    ''' <summary>
    ''' True only on days 14 to 26 and 120 to 352, the days GetStage labels SUMMER LEAGUE and
    ''' SEASON. For example, day 120 gives True and day 353 gives False.
    ''' </summary>
    Public Function GetPlaySim() As Boolean
        Dim bGetPlaySim As Boolean

        If League.GameDate < 14 Or (League.GameDate > 26 And League.GameDate < 120) Or League.GameDate > 352 Then
            bGetPlaySim = False
        Else
            bGetPlaySim = True
        End If

        Return bGetPlaySim

    End Function

    ''' <summary>
    ''' Returns how many alerts exist today, using the same day branches as GetAlerts. For day 1, it
    ''' adds one for a league of 22 to 31 teams and one more for a historical league in a listed
    ''' season with fewer than 32 teams. For example, NumTeams 30 with historical SeasonID 1988
    ''' gives 3.
    ''' </summary>
    Public Function GetAlertCount() As Integer
        Dim sAlert As Integer

        sAlert = 0
        If League.GameDate = 1 Then
            ' This 22-to-31 window is the same one that makes GetAlerts add its expansion note,
            ' which has its own bell icon.
            If League.NumTeams >= 22 And League.NumTeams < 32 Then
                sAlert = 2
            Else
                sAlert = 1
            End If
            If League.Historical = True Then
                ' These are the seasons for which GetAlerts adds its historical expansion note.
                ' The extra alert also requires fewer than 32 teams.
                If (League.SeasonID = 1980 Or League.SeasonID = 1988 Or League.SeasonID = 1989 Or League.SeasonID = 1995 Or League.SeasonID = 2004) And League.NumTeams < 32 Then
                    sAlert += 1
                End If
            End If
        ElseIf League.GameDate = 2 Then
            sAlert = 1
        ElseIf League.GameDate = 8 Then
            sAlert = 1
        ElseIf League.GameDate = 9 Then
            sAlert = 2
        ElseIf League.GameDate = 11 Then
            sAlert = 1
        ElseIf League.GameDate = 13 Then
            sAlert = 1
        ElseIf League.GameDate = 14 Then
            sAlert = 1
        ElseIf League.GameDate = 27 Then
            sAlert = 1
        ElseIf League.GameDate > 27 And League.GameDate <= 46 Then
            ' For days 28 to 46, the count comes from sFAAlert alone, so it is 0 while that text
            ' is empty.
            If sFAAlert <> "" Then
                sAlert = 1
            End If
        ElseIf League.GameDate = 103 Then
            sAlert = 1
        ElseIf League.GameDate = 107 Then
            sAlert = 2
        ElseIf League.GameDate = 108 Then
            sAlert = 1
        ElseIf League.GameDate = 120 Then
            sAlert = 1
        ElseIf League.GameDate >= 227 And League.GameDate <= 234 Then
            If League.GameDate < 233 Then
                sAlert = 1
            ElseIf League.GameDate = 233 Then
                sAlert = 1
            Else
                sAlert = 1
            End If
        ElseIf League.GameDate = 353 Then
            sAlert = 1
        ElseIf League.GameDate = 363 Then
            sAlert = 1
        ElseIf League.GameDate = 364 Then
            sAlert = 1
        ElseIf League.GameDate = 365 Then
            sAlert = 1
            If League.GameType = 0 Then 'challenge mode
                sAlert = 1
            ElseIf League.GameType = 1 Then '1 = sandbox
                sAlert = 1
            End If

        End If

        Return sAlert

    End Function
    ''' <summary>
    ''' Returns today's alert as an HTML fragment: each alert starts with an &lt;i&gt; bell icon
    ''' element, and parts are joined with &lt;br&gt;&lt;br&gt;. Days with no branch return the
    ''' plain default text with no icon. Some days append extra notes with &amp;=, so the notes
    ''' appear in the order of the checks.
    ''' </summary>
    Public Function GetAlerts() As String
        Dim sOut As String

        Dim sMessage As String = "No alerts at this time."

        If League.GameDate = 1 Then 'Pre-season
            sMessage = "<i class='bell red icon'></i>If you're employed as the general manager ownership is waiting to speak to you today. Click the meetings icon in the upper menu to begin the meeting.<br><br>After the meeting (if you had one) click the advance menu option to advance to tomorrow."
            ' Uses the same 22-to-31 team window that GetAlertCount counts.
            If League.NumTeams >= 22 And League.NumTeams < 32 Then
                sMessage &= "<br><br><i class='bell red icon'></i>Today is the only day you can expand the league this season. If you wish to do so go to the commissioner's office by logging in with the drop down in the upper menu bar at the far right."
            End If
            If League.Historical = True Then
                ' Uses the same season list and team limit as GetAlertCount, so the historical
                ' note and its count appear together.
                If (League.SeasonID = 1980 Or League.SeasonID = 1988 Or League.SeasonID = 1989 Or League.SeasonID = 1995 Or League.SeasonID = 2004) And League.NumTeams < 32 Then
                    sMessage &= "<br><br><i class='bell red icon'></i>This upcoming season was a year in which the league expanded. We recommend you run an expansion draft at this time to remain historically accurate. If you do not wish to do so you can expand on this date in any future season as well."
                End If
            End If
        ElseIf League.GameDate = 2 Then 'Hire coaches week
            sMessage = "<i class='bell red icon'></i>It's time to fill those coaching staff vacancies (if you have them). Click the advance menu option in the left side menu and you will go to the page where you can make any offers. Just keep in mind your staff budget when making your offers!"
        ElseIf League.GameDate = 8 Then 'Workout week
            sMessage = "<i class='bell red icon'></i>Now is the time to workout potential draft prospects. Doing so gives you additional information on the prospect which will help you in the draft.<br><br>On the page you will get to select the players to schedule for workouts and also set your draft board if you want. It's a useful tool to help you rank players for the draft!<br><br>Click the advance menu option in the left side menu to schedule the workouts."
        ElseIf League.GameDate = 9 Then 'Draft Day
            sMessage = "<i class='bell red icon'></i>It's draft day! The advance menu option will take you to the draft which must be completed once you begin.<br><br>You also should check your email for a report on some upcoming free agents. You might be able to fill some needs through free agency and can update your draft plans accordingly."
            sMessage &= "<br><br><i class='bell red icon'></i>If you're looking to make trades and see the trade icon unavailable that is because all trades on draft day are initiated from the war room during the draft."
        ElseIf League.GameDate = 11 Then 'Contracts Youth Salary and Qualifying
            sMessage = "<i class='bell red icon'></i>There are a number of contract issues to be dealt with today. You can take care of them by making sure you are viewing your team and clicking the CONTRACTS button on the left side. Check your email box for a full explanation of items that will need to be handled."
        ElseIf League.GameDate = 13 Then 'Invite Players
            sMessage = "<i class='bell red icon'></i>It is just about time for the summer league to begin. You can fill out your summer roster with your own players as well as free agents you might want to check out.<br><br>First add your own players to the roster by making sure you are viewing your team and clicking the ROSTER button on the left side. When you click on players on your roster you will see the option to assign to summer league become available for eligible players. When you are finished click the advance menu option in the left side menu to proceed to where you can fill out the rest of your summer roster."
        ElseIf League.GameDate = 14 Then 'Summer League begins
            sMessage = "<i class='bell red icon'></i>Summer league games are starting today. Simulate or coach them by using the play/sim menu option in the left side menu to go to the daily schedule page.<br><br>Don't forget to look at your DEPTH CHART page to make sure that your lineup and sub matrix are set the way you want for your summer league team. Just be sure to click the check box next to VIEW SUMMMER LEAGUE ROSTER to make changes for the summer league lineups instead of your normal season lineups."
        ElseIf League.GameDate = 27 Then 'Free Agency Starts
            sMessage = "<i class='bell red icon'></i>Free agency is ready to begin. Click the advance menu option in the left side menu to access the free agency page where you will do all of your bidding and advance the season from.<br><br>Don't forget to click the LEAGUE MEDIA link in the left side menu to check out the free agency preview!"
        ElseIf League.GameDate > 27 And League.GameDate <= 46 Then 'Free Agency Period
            ' An empty sFAAlert leaves the default "No alerts at this time." text in place.
            If sFAAlert <> "" Then
                sMessage = "<i class='bell red icon'></i>" & sFAAlert
            End If
        ElseIf League.GameDate = 103 Then 'Rookie Option Deadline
            sMessage = "<i class='bell red icon'></i>If you have rookie options to pick up still today is your final day to do it. You can do this from the CONTRACTS button on the left side. For more information on this see your email inbox."
        ElseIf League.GameDate = 107 Then
            sMessage = "<i class='bell red icon'></i>Today is a good day to assign players to the development league so that your affiliate knows what positions it needs to draft tomorrow. To do this make sure you are viewing your team, click the ROSTER button on the left and then click on a player. If he is eligible to play on your developmemt league team the button to do so will become active.<br><br>Players sent to the d-league can be recalled later if you need them and they can get good playing experience in the meantime."
            sMessage &= "<br><br><i class='bell red icon'></i>You will also find that you will encounter cut scenes at points in time during the game. You can skip any of them by pressing the ESC key."
        ElseIf League.GameDate = 108 Then
            sMessage = "<i class='bell red icon'></i>The developmental league draft is ready to begin. Click the advance menu option in the left side menu to go to it. You can click the CPU Finish button right away if you want to have the AI just skip through it quickly.<br><br>Did you know you can do the drafting for your d-league affiliate? Just make sure you are viewing your team and click the ROSTER button on the left and you will see an option on the page for MANAGE AFFILIATE. Check that box and you can control what goes on with your affiliate team."
        ElseIf League.GameDate = 120 Then
            sMessage = "<i class='bell red icon'></i>The season begins today! Click the play/sim option in the left menu and you will go to the screen where you can simulate or play games. Good luck this season!<br><br>Don't forget today is the final day you can assign your scouting points. Click the binoculars icon in the top menu and then assign your staff points on the scouting page.<br><br>Did you know there are options for simulating like automatically setting human games to simulate or to simulate at different speeds? Click OPTIONS from the hamburger menu in the top bar to see these choices. You can change them at any time."
        ElseIf League.GameDate >= 227 And League.GameDate <= 234 Then
            If League.GameDate < 233 Then
                ' The countdown is 234 minus today, so day 227 reads 7 days away and day 232 reads
                ' 2. Days 233 and 234 get their own wording below.
                sMessage = "<i class='bell red icon'></i>The trade deadline is " & 234 - League.GameDate & " days away. You might want to add players to your trade block as teams are especially active now. Just click on the trade icon in the top menu and drag and drop players you want offers for in the trade block section."
            ElseIf League.GameDate = 233 Then
                sMessage = "<i class='bell red icon'></i>Just a reminder that tomorrow is the trade deadline."
            Else
                sMessage = "<i class='bell red icon'></i>Today is the trade deadline - last chance to make any deals before the playoffs."
            End If
        ElseIf League.GameDate = 353 Then 'Draft Lottery
            sMessage = "<i class='bell red icon'></i>Today is the draft lottery. This is how the draft order is determined for next season. Click the advance menu option in the left side menu to begin."
        ElseIf League.GameDate = 363 Then 'View Awards
            sMessage = "<i class='bell red icon'></i>The award winners have been decided for this season. Click the advance menu option in the left side menu to see the winners!"
        ElseIf League.GameDate = 364 Then 'Meetings
            sMessage = "<i class='bell red icon'></i>If you're employed as the general manager, ownership is waiting to speak to you today. Click the meetings icon in the top menu to speak with the owner.<br><br>After the meeting (if you had one) click the advance menu option to advance to tomorrow."
        ElseIf League.GameDate = 365 Then 'Final Day
            ' The base text ends with <br><br> so the mode note starts on its own line. Any
            ' GameType other than 0 or 1 returns the base text alone.
            sMessage = "<i class='bell red icon'></i>Today is the final day of the game year.<br><br>"
            If League.GameType = 0 Then 'challenge mode
                sMessage &= "<i class='bell red icon'></i>Because you are playing in challenge mode the fate of your employement lies with your ownership. If you are employed still, congratulations! If not it is time to see if there is a job opening. Click the meetings icon in the top menu and then select a team to meet with and hopefully you can land a job this season."
            ElseIf League.GameType = 1 Then '1 = sandbox
                sMessage &= "<i class='bell red icon'></i>Because you are playing in sandbox mode you can click the meetings icon to meet with any team today and take over as their general manager."
            End If

        End If

        sOut = sMessage
        Return sOut

    End Function

End Module
