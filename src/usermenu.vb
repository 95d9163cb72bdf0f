' Builds the shared user menu bar after a page loads, and handles the menu's actions for notes,
' trades, free agents, the office and switching logins. OnLoadEnd reads the current user's
' database, or the commissioner database when UserLoaded is 0, to badge unread email and untaken
' calls. It then sets the four T/F role fields and calls getLogins, which reads sMP, so those
' fields must be set first. The role flags and the permissions from CheckAllowFA and
' CheckAllowTrades go to the page script in one updateUserMenuStatus call. loadOffice and
' loadLogin change the globals UserLoaded, League.TeamLoaded and League.LeagueLoaded before they
' navigate, and the next page's OnLoadEnd rebuilds the menu from those values.
Option Strict Off
Option Explicit On
Imports System.Data.SQLite
Imports System.Text
Imports ElectricUI

''' <summary>
''' Page include handler whose work is all in OnLoadEnd and the public action functions;
''' OnLoadStart, JavaScriptContextCreated and CloseDown are empty.
''' </summary>
Public Class usermenu
	Implements IPageIncludeHandler
	''' <summary>
	''' "T" when the commissioner (UserLoaded 0) is logged in and "F" for any other login; it is
	''' sent to the page script as a string flag.
	''' </summary>
	Private sCommish As String
	''' <summary>
	''' "T" for the commissioner or for a user who is the GMID of their own team; "F" when the user
	''' has no team or someone else is GM.
	''' </summary>
	Private sGM As String
	''' <summary>
	''' "T" for a multiplayer league; getLogins reads this field to decide which logins to list, so
	''' OnLoadEnd sets it before calling getLogins.
	''' </summary>
	Private sMP As String
	''' <summary>
	''' Copy of the global MPCommishLogin taken when OnLoadEnd runs.
	''' </summary>
	Private sMPCommish As String

	Public Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection) Implements IPageIncludeHandler.OnLoadStart
	End Sub

	Public Sub JavaScriptContextCreated(webui As WebUI) Implements IPageIncludeHandler.JavaScriptContextCreated
	End Sub
	''' <summary>
	''' Every result is written as HTML into fixed element ids. The order is: stage label, mail and
	''' call badges, role flags, the login dropdown and avatar, the heading chosen by sActiveForm,
	''' alerts, and for a non-commissioner the notes textarea.
	''' </summary>
	Public Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection) Implements IPageIncludeHandler.OnLoadEnd
		Dim iMail, i, iStage As Integer
		Dim sSQL, sAlerts As String
		Dim collection As New List(Of Dictionary(Of String, Object))
		Dim parameters As List(Of Au.DataAccess.insertParameterSQLite) = New List(Of Au.DataAccess.insertParameterSQLite)

		'stage
		Dim sStage As String = GetStage()
		webui.html("#stage", "<b>" & sStage & "</b>",False)

		'get email count
		iMail = 0
		' UserLoaded 0 means the commissioner. Any positive value indexes NonPlayerList, and that
		' entry's NonPlayerID selects the user's own database in g_ownerDB.
		If UserLoaded > 0 Then
			collection = g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC")
		Else
			collection = g_commishDB.loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC")
		End If

		For Each record As Dictionary(Of String, Object) In collection
			' Rows still have to match UserID = UserLoaded, so in the commissioner database only
			' rows with UserID 0 count. Read 0 marks an unread mail. Example: three rows for this
			' user with one at Read 1 gives a badge of 2.
			If record("UserID") = UserLoaded AndAlso record("Read") = 0 Then
				iMail = iMail + 1
			End If
		Next
		' With no unread mail the icon is drawn without the floating counter label.
		If iMail > 0 Then
			webui.html("#mnuEmail", "<i class='envelope icon' style='color:white'></i><div class='floating ui mini ddspb-orange circular label' style='margin-right:15px; margin-top:10px'>" & iMail & "</div>", False)
		Else
			webui.html("#mnuEmail", "<i class='envelope icon' style='color:white'></i></div>", False)
		End If

		'Hot Line/P and T
		Dim bLeadTalk As Boolean = False
		' Calls are only checked for a logged-in user, so the commissioner never gets the NEW
		' badge.
		If UserLoaded > 0 Then
			collection = g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).loadDataListSQL("SELECT * FROM Calls")
			For Each record As Dictionary(Of String, Object) In collection
				' Once one call is found that is untaken and dated on the current League.GameDate,
				' the flag stays True and later rows are passed over. Calls from other days, or
				' already taken, never set it.
				If bLeadTalk = False Then
					If record("Taken") = False Then
						If record("Day") = League.GameDate Then
							bLeadTalk = True
						End If
					End If
				End If
			Next
		End If

		If bLeadTalk Then
			webui.html("#mnuPhone", "<i class='comment dots icon' style='color:white'></i><div class='floating ui mini ddspb-orange label' style='margin-right:5px; margin-top:10px'>NEW</div>", False)
		Else
			webui.html("#mnuPhone", "<i class='comment dots icon' style='color:white'></i></div>", False)
		End If


		'check for commissioner
		If UserLoaded > 0 Then
			' A positive UserLoaded is never the commissioner here. GM status needs a team (TeamID
			' above 0) whose GMID equals this user.
			sCommish = "F"
			If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
				If TeamList.Item(NonPlayerList.Item(UserLoaded).TeamID).GMID = UserLoaded Then
					sGM = "T"
				Else
					sGM = "F"
				End If
			Else
				sGM = "F"
			End If
		Else
			' The commissioner is treated as both commissioner and GM.
			sCommish = "T"
			sGM = "T"
		End If

		'check for multiplayer
		If League.IsMPLeague Then
			sMP = "T"
		Else
			sMP = "F"
		End If
		' MPCommishLogin is a global that loadOffice sets; getLogins reads the global directly,
		' not this copy.
		If MPCommishLogin Then
			sMPCommish = "T"
		Else
			sMPCommish = "F"
		End If

		' Besides returning the dropdown items, getLogins writes the avatar and clothes images
		' through g_webUI, and it relies on sMP being set above.
		webui.html("#ddselectlogin", getLogins(), False)

		Dim sAllowFA As String
		' The FA and trade permissions are turned into the same T/F string form as the role flags.
		If CheckAllowFA() Then
		sAllowFA = "T"
		Else
		sAllowFA = "F"
		End If 
		Dim sAllowTR As String 
		If CheckAllowTrades() Then
		sAllowTR = "T"
		Else
		sAllowTR = "F"
		End If
		' The script receives seven quoted values by position: UserLoaded, commissioner, GM,
		' multiplayer, multiplayer commissioner, FA allowed, trades allowed. Changing the order
		' here needs the same change in the script.
		webui.executeJavaScript("_e.include.updateUserMenuStatus('" & UserLoaded & "','" & sCommish & "','" & sGM & "','" & sMP & "','" & sMPCommish & "', '" & sAllowFA & "', '" & sAllowTR & "')")

		'set headings
		If sActiveForm = "Dashboard" Then
			' Each known sActiveForm gets its own icon and title. The team pages, Dashboard
			' through TeamHistory, put the upper-cased city and team name of League.TeamLoaded
			' before the title, so they read TeamList.Item(League.TeamLoaded).
			webui.html("#topheading", "<i class='dashboard large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & " <b>DASHBOARD</b></font>",False)
		ElseIf sActiveForm = "Staff" Then
			webui.html("#topheading", "<i class='clipboard large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & " <b>COACHING STAFF</b></font>",False)
		ElseIf sActiveForm = "Roster" Then
			webui.html("#topheading", "<i class='users large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & " <b>ROSTER</b></font>",False)
		ElseIf sActiveForm = "Stats" Then
			webui.html("#topheading", "<i class='chart bar large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>STATISTICS</b>",False)
		ElseIf sActiveForm = "Contracts" Then
			webui.html("#topheading", "<i class='money bill large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>CONTRACTS</b>",False)
		ElseIf sActiveForm = "Depth" Then
			webui.html("#topheading", "<i class='sitemap large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>DEPTH CHART & SUB MATRIX</b>",False)
		ElseIf sActiveForm = "Strategy" Then
			webui.html("#topheading", "<i class='chess large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>STRATEGY</b>",False)
		ElseIf sActiveForm = "Insights" Then
			webui.html("#topheading", "<i class='lightbulb large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>TEAM INSIGHTS</b>",False)
		ElseIf sActiveForm = "TeamSchedule" Then
			webui.html("#topheading", "<i class='calendar large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>SCHEDULE</b>",False)
		ElseIf sActiveForm = "TeamInfo" Then
			webui.html("#topheading", "<i class='info large circle icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>TEAM INFORMATION</b>",False)
		ElseIf sActiveForm = "TeamHistory" Then
			webui.html("#topheading", "<i class='archive large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetCityName() & " " & TeamList.Item(League.TeamLoaded).GetTeamName) & "  <b>TEAM HISTORY</b>",False)
		ElseIf sActiveForm = "Office" Then
			' From here on the headings use fixed text and do not read TeamList.
			webui.html("#topheading", "<i class='briefcase large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;YOUR <b>OFFICE</b>",False)
		ElseIf sActiveForm = "CommishOffice" Then
			webui.html("#topheading", "<i class='briefcase large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;COMMISSIONERS <b>OFFICE</b>",False)
		ElseIf sActiveForm = "Email" Then
			webui.html("#topheading", "<i class='envelope large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;EMAIL <b>INBOX</b>",False)
		ElseIf sActiveForm = "KeyDates" Then
			webui.html("#topheading", "<i class='calendar check large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;KEY <b>DATES</b>",False)
		ElseIf sActiveForm = "Search" Then
			webui.html("#topheading", "<i class='search large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PLAYER <b>SEARCH</b>",False)
		ElseIf sActiveForm = "Compare" Then
			webui.html("#topheading", "<i class='balance scale large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PLAYER <b>COMPARISON</b>",False)
		ElseIf sActiveForm = "Trade" Then
			webui.html("#topheading", "<i class='sync large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PLAYER <b>TRADES</b>",False)
		ElseIf sActiveForm = "SignFA" Then
			webui.html("#topheading", "<i class='handshake large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SIGN <b>FREE AGENTS</b>",False)
		ElseIf sActiveForm = "Scout" Then
			webui.html("#topheading", "<i class='binoculars large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;FUTURE <b>DRAFT SCOUTING</b>",False)
		ElseIf sActiveForm = "LeagueMedia" Then
			webui.html("#topheading", "<i class='newspaper outline large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>MEDIA</b>",False)
		ElseIf sActiveForm = "Standings" Then
			webui.html("#topheading", "<i class='signal large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>STANDINGS</b>",False)
		ElseIf sActiveForm = "Finances" Then
			webui.html("#topheading", "<i class='dollar sign large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>FINANCES</b>",False)
		ElseIf sActiveForm = "Transactions" Then
			webui.html("#topheading", "<i class='map signs large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>TRANSACTIONS</b>",False)
		ElseIf sActiveForm = "LeagueLeaders" Then
			webui.html("#topheading", "<i class='user friends large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>LEADERS</b>",False)
		ElseIf sActiveForm = "Almanac" Then
			webui.html("#topheading", "<i class='archive large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>ALMANAC</b>",False)
		ElseIf sActiveForm = "Milestones" Then
			webui.html("#topheading", "<i class='road large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;MILESTONE <b>TRACKER</b>",False)
		ElseIf sActiveForm = "DaySchedule" Then
			webui.html("#topheading", "<i class='basketball ball large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;DAILY <b>SCHEDULE</b>",False)
		ElseIf sActiveForm = "Magazine_Draft" Then
			webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;DRAFT <b>GUIDE</b>",False)
		ElseIf sActiveForm = "Magazine_FA" Then
			webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;FREE AGENCY <b>GUIDE</b>",False)
		ElseIf sActiveForm = "Magazine_Fantasy" Then
			webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;FANTASY <b>GUIDE</b>",False)
		ElseIf sActiveForm = "Magazine_Preview" Then
			webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SEASON PREVIEW <b>GUIDE</b>",False)
		ElseIf sActiveForm = "FreeAgency" Then
			webui.html("#topheading", "<i class='handshake large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;FREE <b>AGENCY</b>",False)
		ElseIf sActiveForm = "Options" Then
			webui.html("#topheading", "<i class='cogs large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;LEAGUE <b>OPTIONS</b>",False)
		ElseIf sActiveForm = "Edit Player" Then
			webui.html("#topheading", "<i class='edit large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;EDIT/ADD <b>PLAYERS</b>",False)
		ElseIf sActiveForm = "Edit Coach" Then
			webui.html("#topheading", "<i class='edit large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;EDIT/ADD <b>COACHES</b>",False)
		ElseIf sActiveForm = "Help" Then
			webui.html("#topheading", "<i class='question circle large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;DDS:PB <b>HELP</b>",False)
		ElseIf sActiveForm = "Workouts" Then
			webui.html("#topheading", "<i class='running large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PRE-DRAFT <b>WORKOUTS</b>",False)
		ElseIf sActiveForm = "Invites" Then
			webui.html("#topheading", "<i class='sun large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SUMMER LEAGUE <b>INVITES</b>",False)
		ElseIf sActiveForm = "TrainingCamp" Then
			webui.html("#topheading", "<i class='dumbbell large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;TRAINING <b>CAMP</b>",False)
		ElseIf sActiveForm = "CoachFA" Then
			webui.html("#topheading", "<i class='handshake large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;COACH <b>HIRING</b>",False)
		Else
			' Any form name not listed above clears the heading.
			webui.html("#topheading", "",False)
		End If

		'set alert button
		i = 0
		' GetAlertCount supplies the number on the red badge, and GetAlerts supplies the text
		' placed in #alerttext.
		i = GetAlertCount()
		If i > 0 Then
			webui.html("#mnuAlerts", "<i class='bell icon' style='color:white'></i><div class='floating ui mini red circular label' style='margin-right:15px; margin-top:10px'>" & i & "</div>", False)
		Else
			webui.html("#mnuAlerts", "<i class='bell icon' style='color:white'></i></div>", False)
		End If
		sAlerts = GetAlerts()
		webui.html("#alerttext", "<div class='description'>" & sAlerts & "</div>", False)

		'coach notes
		'ok create notes form
		Dim sForm As String
		Dim sNotes As String
		' Notes are kept per user in that user's own database; the commissioner gets no notes
		' form.
		If UserLoaded > 0 Then
			'check for record if not found create record in coachnotes table
			collection = g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).loadDataListSQL("SELECT * FROM CoachNotes")
			' iStage is reused as a row counter here. When CoachNotes is empty, one row holding
			' "No notes" and the CoachID is inserted, so the read below and the UPDATE in
			' loadSaveNotes have a row to work on.
			iStage = 0
			For Each record As Dictionary(Of String, Object) In collection
				iStage = iStage + 1
			Next
			If iStage = 0 Then
				parameters = New List(Of Au.DataAccess.insertParameterSQLite)
				parameters.Add(New Au.DataAccess.insertParameterSQLite With {
					.Name = "@Notes",
					.Value = "No notes"
				})
				parameters.Add(New Au.DataAccess.insertParameterSQLite With {
					.Name = "@CoachID",
					.Value = UserLoaded
				})
				sSQL = "INSERT INTO CoachNotes (Notes, CoachID) VALUES (@Notes, @CoachID)"
				g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).preparedInsert(sSQL, parameters)
			End If

			'reset sNotes

			sNotes = ""
			' The table is read again after any insert. If several rows exist, the last one
			' returned wins, because each pass overwrites sNotes.
			collection = g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).loadDataListSQL("SELECT * FROM CoachNotes")
			For Each record As Dictionary(Of String, Object) In collection
				sNotes = record("Notes")
			Next
			sForm = "<div class='field'>"
			' Saved notes hold line breaks as the entity pair written by loadSaveNotes; inside a
			' textarea the browser shows these as real line breaks.
			sForm = sForm & "<textarea id='txtNotes' style='background-color:#333333; color:white'>" & sNotes & "</textarea>"
			sForm = sForm & "</div>"
			webui.html("#notesform", "" & sForm & "", False)
		End If
	End Sub

	Public Sub CloseDown(webui As WebUI) Implements IPageIncludeHandler.CloseDown
	End Sub

	''' <summary>
	''' Builds the login dropdown items as HTML. Each item's data-value is a NonPlayerID, and 0
	''' stands for Commissioner, matching the 0 case in loadLogin. NonPlayerList is walked from 1 to
	''' Count, so it is treated as 1-based, and only players with IsHuman true are listed.
	''' </summary>
	Private Function getLogins()

        Dim sb As New StringBuilder
		Dim iLogin As Integer
		' URL base used for displayed photos. The existence check below uses
		' League.GetNonPlayerPhotoPath instead, so both must refer to the same folder for the
		' shown image to match the checked file.
		Dim baseUrl As String = "disk://graphics/nonplayers/"
		' A multiplayer league without a commissioner login lists only the current user. A
		' commissioner login, or a league that is not multiplayer, lists Commissioner plus every
		' human non-player.
		If sMP = "T" Then
			If MPCommishLogin Then
			sb.Append("<div class='item' data-value='0'>Commissioner</div>")
				Dim cnt As clsNonPlayer
				Dim iNumNPs As Integer = NonPlayerList.Count()
				For iLogin = 1 To iNumNPs
					cnt = NonPlayerList.Item(iLogin)
					If cnt.IsHuman() = True Then
						sb.Append("<div class='item' data-value='" & cnt.NonPlayerID & "'>" & cnt.GetFirstName() & " " & cnt.GetLastName() & "</div>")
					End If
					cnt = Nothing
				Next
			Else
				Dim cnt As clsNonPlayer
				' Only the logged-in user is offered, so this login cannot switch to another user
				' from the dropdown.
				cnt = NonPlayerList.Item(UserLoaded)
				sb.Append("<div class='item' data-value='" & cnt.NonPlayerID & "'>" & cnt.GetFirstName() & " " & cnt.GetLastName() & "</div>")
				cnt = Nothing
			End If
		Else
            sb.Append("<div class='item' data-value='0'>Commissioner</div>")
            Dim cnt As clsNonPlayer
            Dim iNumNPs As Integer = NonPlayerList.Count()
            For iLogin = 1 To iNumNPs
                cnt = NonPlayerList.Item(iLogin)
                If cnt.IsHuman = True Then
                    sb.Append("<div class='item' data-value='" & cnt.NonPlayerID & "'>" & cnt.GetFirstName() & " " & cnt.GetLastName() & "</div>")
                End If
                cnt = Nothing
            Next
		End If

		' This function also sets the avatar (#imguser) and clothes (#imgclothes) images, so the
		' caller gets the images as a side effect.
		If UserLoaded > 0 Then
			Dim cnt As clsNonPlayer
			cnt = NonPlayerList.Item(UserLoaded)
			If fileExists(League.GetNonPlayerPhotoPath() & cnt.GetNonPlayerPhoto()) Then
				'ok find repication or factual and create image ...
				Dim sUserImage As String = baseUrl & cnt.GetNonPlayerPhoto()
				g_webUI.html("#imguser", "<image class='ui avatar image' src='" & sUserImage & "' style='width:48px; height:35px'>", False)
				' Photos whose path starts with "fac/" get a clothes layer, and CoachStyle names
				' the PNG. Example: CoachStyle 4 loads clothes/4.png, while 0 or less falls back
				' to 1.png. Any other photo clears the clothes image.
				If cnt.GetNonPlayerPhoto().Substring(0, 4) = "fac/" Then 
					If cnt.CoachStyle > 0 Then
                        Dim sImage As String = NonPlayerList.Item(UserLoaded).CoachStyle & ".png"
                        g_webUI.html("#imgclothes", "<image class='ui avatar image' src='disk://graphics/nonplayers/clothes/" & sImage & "' style='width:48px; height:35px'>", False)
                    Else
						g_webUI.html("#imgclothes", "<image class='ui avatar image' src='disk://graphics/nonplayers/clothes/1.png' style='width:48px; height:35px'>", False)
					End If 
				Else 
				g_webUI.html("#imgclothes", "<image src=''>", False)
				End If 
			Else
				' With no photo file, Gender 0 gets default.png and any other value gets
				' defaultF.png; the clothes layer is cleared either way.
				If cnt.Gender = 0 Then 
				g_webUI.html("#imguser", "<image class='ui avatar image' src='disk://graphics/nonplayers/default.png' style='width:48px; height:35px'>", False)
				Else 
				g_webUI.html("#imguser", "<image class='ui avatar image' src='disk://graphics/nonplayers/defaultF.png' style='width:48px; height:35px'>", False)
				End If 
				g_webUI.html("#imgclothes", "<image src=''>", False)
			End If
			cnt = Nothing
		Else
			' The commissioner always gets the default avatar with no clothes layer.
			g_webUI.html("#imguser", "<image class='ui avatar image' src='disk://graphics/nonplayers/default.png' style='width:48px; height:35px'>", False)
            g_webUI.html("#imgclothes", "<image src=''>", False)
        End If

        Return sb.ToString()
	End Function

	''' <summary>
	''' Saves the textarea text sent as s1 to the current user's CoachNotes. It reads
	''' NonPlayerList.Item(UserLoaded), so it needs a logged-in user. preparedInsert runs the UPDATE
	''' as a parameterized statement. The statement has no WHERE clause, so every CoachNotes row in
	''' that database receives the text; this relies on OnLoadEnd having created the row.
	''' </summary>
	Public Function loadSaveNotes(webui As WebUI, ByVal jsonObj As Object)
		Dim sSQL As String
		Dim collection As New List(Of Dictionary(Of String, Object))
		Dim parameters As List(Of Au.DataAccess.insertParameterSQLite) = New List(Of Au.DataAccess.insertParameterSQLite)
		Dim s1 As String = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
		Dim sRet As String = "&#013;&#010;"
		' Each line feed becomes the entity pair for CR LF, so OnLoadEnd can put the stored text
		' straight into the textarea. Example: "a", LF, "b" is stored as a&#013;&#010;b.
		s1 = s1.Replace(vbLf, sRet)
		parameters = New List(Of Au.DataAccess.insertParameterSQLite)
		parameters.Add(New Au.DataAccess.insertParameterSQLite With {
			.Name = "@Notes",
			.Value = s1
		})
		sSQL = "UPDATE CoachNotes SET Notes = @Notes"
		g_ownerDB(NonPlayerList.Item(UserLoaded).NonPlayerID).preparedInsert(sSQL, parameters)
		Return Nothing
	End Function

	''' <summary>
	''' Returns a dictionary whose "allow" entry is Y or N. Only when trading is allowed does it set
	''' the globals TradeCameFrom to "trades" and IncomingTrade to False; a refusal leaves them
	''' untouched.
	''' </summary>
	Public Function loadTrades(webui As WebUI, ByVal jsonObj As Object)
		Dim batch As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

		If CheckAllowTrades() Then
			TradeCameFrom = "trades"
			IncomingTrade = False
			batch.Add("allow", "Y")
		Else
			batch.Add("allow", "N")
		End If
		Return batch
	End Function

	''' <summary>
	''' Goes straight to the free agent page; no permission check happens in this function.
	''' </summary>
	Public Function loadFAs(webui As WebUI, ByVal jsonObj As Object)
		webui.GoToPage("html/freeagents.html", True)
		Return Nothing
	End Function

	''' <summary>
	''' Sets League.LeagueLoaded and League.TeamLoaded from the user's TeamID, then opens the office
	''' page. TeamID 1 to 32 gives league 1, 33 to 64 gives league 2, and above 64 gives league 3.
	''' Example: TeamID 40 gives LeagueLoaded 2 and TeamLoaded 40.
	''' </summary>
	Public Function loadOffice(webui As WebUI, ByVal jsonObj As Object)
		If UserLoaded > 0 Then
			If Not League.IsMPLeague Then
				' Outside multiplayer, a user login clears MPCommishLogin, and a user with no team
				' gets league 1 and team 0.
				MPCommishLogin = False
				If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
					If NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
						League.LeagueLoaded = 1
					ElseIf NonPlayerList.Item(UserLoaded).TeamID <= 64 Then
						League.LeagueLoaded = 2
					Else
						League.LeagueLoaded = 3
					End If
					League.TeamLoaded = NonPlayerList.Item(UserLoaded).TeamID
				Else
					League.LeagueLoaded = 1
					League.TeamLoaded = 0
				End If
			Else
				' In a multiplayer league MPCommishLogin is set True only when GameType is 3; for
				' any other type it keeps its current value.
				If Not League.GameType = 2 Then
					If League.GameType = 3 Then
						MPCommishLogin = True
					End If
				End If

				' A TeamID of 0 falls into the first branch here, giving league 1 with team 0, the
				' same result as the non-multiplayer path.
				If NonPlayerList.Item(UserLoaded).TeamID <= 32 Then
					League.LeagueLoaded = 1
				ElseIf NonPlayerList.Item(UserLoaded).TeamID <= 64 Then
					League.LeagueLoaded = 2
				Else
					League.LeagueLoaded = 3
				End If
				If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
					League.TeamLoaded = NonPlayerList.Item(UserLoaded).TeamID
				Else
					League.TeamLoaded = 0
				End If
			End If

			webui.GoToPage("html/office.html", True)
		ElseIf UserLoaded = 0 Then
			MPCommishLogin = True
			League.TeamLoaded = 0
			League.LeagueLoaded = 1
			webui.GoToPage("html/commishoffice.html", True)
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Works in two stages: whether this login may trade, then whether the game date allows it. The
	''' commissioner passes the first stage. A user passes only as GMID of their own team, and
	''' LocalMode gives the same result either way. Every other branch, head coach included, yields
	''' False.
	''' </summary>
	Private Function CheckAllowTrades() As Boolean
		Dim bTRCheck As Boolean
		Dim bAllow As Boolean
		Dim iTeam As Integer
		If UserLoaded = 0 Then
			bAllow = True
		Else
			'check local multiplayer login
			iTeam = NonPlayerList.Item(UserLoaded).TeamID
			If iTeam > 0 Then
				If TeamList.Item(iTeam).GMID = UserLoaded And League.LocalMode = False Then
					'user is only gm
					bAllow = True
				ElseIf TeamList.Item(iTeam).GMID = UserLoaded And League.LocalMode Then
					'commish login gm
					bAllow = True
				ElseIf TeamList.Item(iTeam).GetCoachID(1) > 0 Then
					If TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Then
						'commish login coach
						bAllow = False
					Else
						'this user is only coach
						bAllow = False
					End If
				Else
					bAllow = False
				End If
			Else
				bAllow = False
			End If
		End If
		If bAllow Then
			' The date must be above 0, not 9, and not in 235 to 363 inclusive. The team number
			' must also be 32 or lower, and the commissioner's iTeam stays 0, so it passes.
			' Example: GameDate 100 with team 5 allows a trade, while GameDate 300 refuses.
			If (League.GameDate > 0 And League.GameDate <> 9) And (Not (League.GameDate > 234 And League.GameDate <= 363)) And iTeam <= 32 Then
					bTRCheck = True
			ElseIf (League.GameDate = 9) Then
				bTRCheck = False
				'0-aug 21 = merge dates 
			Else
				bTRCheck = False
			End If
		Else
			bTRCheck = False
		End If
		' League.DisableTrades overrides every earlier result.
		If League.DisableTrades Then
			bTRCheck = False
		End If
		Return bTRCheck
	End Function

	''' <summary>
	''' Uses the same role test as CheckAllowTrades, then allows free agency only for GameDate 120
	''' to 297 inclusive.
	''' </summary>
	Private Function CheckAllowFA() As Boolean
		Dim bAllow As Boolean
		Dim bFACheck As Boolean
		Dim iAllow As Integer
		If UserLoaded = 0 Then
			bAllow = True
		Else
			'check local multiplayer login
			iAllow = NonPlayerList.Item(UserLoaded).TeamID
			If iAllow > 0 Then
				If TeamList.Item(iAllow).GMID = UserLoaded And League.LocalMode = False Then
					'user is only gm
					bAllow = True
				ElseIf TeamList.Item(iAllow).GMID = UserLoaded And League.LocalMode Then
					'commish login gm
					bAllow = True
				ElseIf TeamList.Item(iAllow).GetCoachID(1) > 0 Then
					If TeamList.Item(iAllow).GetCoachID(1) = UserLoaded Then
						'commish login coach
						bAllow = False
					Else
						'this user is only coach
						bAllow = False
					End If
				Else
					bAllow = False
				End If
			Else
				bAllow = False
			End If
		End If
		' A team numbered 33 to 64 is allowed even without the GM role when the team whose AffilID
		' points at it has ManageDLRoster set. If several teams point at it, the last one in the
		' loop decides.
		If iAllow > 32 And iAllow <= 64 Then
			'mid major FAs
			Dim iParent As Integer = 0
			For i As Integer = 1 To League.NumTeams
				If TeamList.Item(i).AffilID = iAllow Then
					iParent = i
				End If
			Next
			If iParent > 0 Then
				If TeamList.Item(iParent).ManageDLRoster Then
					bAllow = True
				End If
			End If
		End If
		' bFACheck starts False, so any date outside the window leaves it False. Example: an
		' allowed user at GameDate 150 gets True, and at GameDate 300 gets False.
		If bAllow Then
			If (League.GameDate >= 120 And League.GameDate <= 297) Then
				bFACheck = True
			End If
		Else
			bFACheck = False
		End If
		Return bFACheck
	End Function

	''' <summary>
	''' Switches the active login to the id sent as i1 and sets EmptyBackStack. For i1 = 0 it saves
	''' the previous user in LastUser and opens the commissioner office. A user with a team gets
	''' that team loaded and the dashboard; one without a team gets TeamLoaded 0 and the office
	''' page. Unlike loadOffice, it does not change LeagueLoaded or MPCommishLogin.
	''' </summary>
	Public Function loadLogin(webui As WebUI, ByVal jsonObj As Object)
		EmptyBackStack = True
		' If the lookup returns Nothing, the Integer becomes 0, and the call is then handled as
		' the commissioner login.
		Dim i1 As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
		If i1 = 0 Then
			LastUser = UserLoaded
			UserLoaded = 0
			webui.GoToPage("html/commishoffice.html", True)
		Else
			UserLoaded = i1
			If NonPlayerList.Item(UserLoaded).TeamID > 0 Then
				League.TeamLoaded = NonPlayerList.Item(UserLoaded).TeamID
				webui.GoToPage("html/dashboard.html", True)
			Else
				League.TeamLoaded = 0
				webui.GoToPage("html/office.html", True)
			End If
		End If

		Return Nothing
	End Function

End Class
