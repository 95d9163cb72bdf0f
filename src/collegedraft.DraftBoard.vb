' Redraws the college draft board in the embedded web UI by building HTML strings and pushing them
' into page elements through g_webUI.html. Both routines read shared draft state (intPick,
' intOrder, CollegeDraftRound, TeamList, sLogo). They also write the class-level ticker arrays
' lNextPick, lNextPickNum, lNextLogo and lNextAbb, so the four-slot "next picks" strip carries
' over from one call to the next. ShowDraftBoard moves the strip along by one slot, while
' ShowPostTradeDraftBoard rebuilds its names and logos straight from intOrder. Both advance the
' round at a round boundary, reset or clear the clock, and end the draft once round two is
' finished. While the draft is running, both then hand control to CheckPickStatus followed by
' MakeComputerPick.
Imports System.Drawing
Imports ElectricUI

Partial Public Class collegedraft
	Inherits BasePageHandler
	Implements ICustomPageBackground

#Region "Thread - Draft Clock"

#End Region

	''' <summary>
	''' Repaints the board for the pick at intPick. The ticker update here depends on the previous
	''' call having left the strip holding picks intPick-1 through intPick+2.
	''' </summary>
	Public Sub ShowDraftBoard()
		Dim i As Integer
		Dim tmp1 As String

		' The very first pick of the draft has no earlier strip to shift, so all four slots are
		' filled directly with picks 1 to 4. intOrder maps a pick number to a TeamList index.
		If CollegeDraftRound = 1 And intPick = 1 Then
			For i = 1 To 4
				lNextPick(i) = UCase(TeamList.Item(intOrder(i)).GetTeamName)
				lNextPickNum(i) = i
				lNextLogo(i) = sLogo(intOrder(i))
			Next
		Else
			' Each slot takes the value of the slot after it, which drops the pick just made. Only
			' slot 4 then needs new data. For example, with intPick = 5 the strip held picks 4 to
			' 7; after the shift it holds 5, 6 and 7, and slot 4 receives pick 8.
			For i = 1 To 3
				lNextPick(i) = lNextPick(i + 1)
				lNextPickNum(i) = lNextPickNum(i + 1)
				lNextLogo(i) = lNextLogo(i + 1)
			Next
			' The draft has League.NumTeams * 2 picks in total, which is two rounds. With 32
			' teams, at intPick = 62 the value 62 + 3 = 65 is past pick 64, so slot 4 is blanked
			' instead of indexing past the end of intOrder.
			If intPick + 3 > (League.NumTeams * 2) Then
				lNextPick(4) = ""
				lNextPickNum(4) = ""
				lNextLogo(4) = ""
			Else
				lNextPick(4) = UCase(TeamList.Item(intOrder(intPick + 3)).GetTeamName)
				lNextPickNum(4) = intPick + 3
				lNextLogo(4) = sLogo(intOrder(intPick + 3))
			End If
		End If

		' Writes the four slots into elements nextpicknum1..4, nextlogo1..4 and nextpick1..4. A
		' blank logo produces empty markup, so no image tag with an empty file name is emitted.
		For i = 1 To 4
			tmp1 = ""
			tmp1 = "<label style='font-size:16px; color:white; margin-left:1px'><b>" & lNextPickNum(i) & "</b></label>"
			g_webUI.html("#nextpicknum" & i, tmp1, False)

			tmp1 = ""
			If lNextLogo(i) = "" Then
				tmp1 = ""
			Else
				tmp1 = "<img style='height:30px; width:30px; margin-top:-4px' src='disk://graphics/logos/" & lNextLogo(i) & "'>"
			End If
			g_webUI.html("#nextlogo" & i, tmp1, False)

			tmp1 = ""
			tmp1 = "<label style='font-size:16px'>&nbsp;<b>" & lNextPick(i) & "</b></label>"
			g_webUI.html("#nextpick" & i, tmp1, False)
		Next

		' Checks for a round boundary, measured against intNumTeams. With 32 teams, pick 33 starts
		' round 2 and pick 65 means both rounds are done. The computer-pick counters are reset at
		' either boundary.
		If intPick = intNumTeams + 1 Or intPick = (intNumTeams * 2) + 1 Then
			iCPUPickTime = 0
			iCPUPick = 0
			If intPick = intNumTeams + 1 Then
				CollegeDraftRound = 2
			ElseIf intPick = (intNumTeams * 2) + 1 Then
				CollegeDraftRound = 3
			End If

			' Round 2 starts with a 2:00 clock, held as 120 in intQSeconds and mirrored in
			' intMinutes and intSeconds. Beyond round 2 the clock is zeroed and both clock
			' elements are emptied.
			If CollegeDraftRound = 1 Then
				intQSeconds = 300
				intMinutes = 5
				intSeconds = 0
			ElseIf CollegeDraftRound = 2 Then
				intQSeconds = 120
				intMinutes = 2
				intSeconds = 0
			Else
				intQSeconds = 0
				intMinutes = 0
				intSeconds = 0
				g_webUI.html("#displayboardclock", "", False)
				g_webUI.html("#displaybottomclock", "", False)
			End If

			' Reaching round 3 ends the draft. The running flags are cleared, the clock timer is
			' stopped, and the page's vbEndDraft script is called. Clearing bDraftIsGoing here
			' also skips the pick handling at the end of this routine.
			If CollegeDraftRound > 2 Then
				bCPUFinish = False
				bSkipping = False
				bDraftIsGoing = False
				DraftClockTimer.Enabled = False
				g_webUI.executeJavaScript("vbEndDraft()")
			End If
		End If

		' Team colors are stored as OLE color integers and converted to HTML color strings for the
		' CSS. This block is skipped once the draft has ended, because intOrder(intPick) would
		' then point past the last pick.
		If CollegeDraftRound <= 2 Then
			sColor1 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(intOrder(intPick)).PrimeColor))
			sColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(intOrder(intPick)).SecondColor))

			' In this routine the large current-team boards are painted only for the first pick of
			' the draft. On later calls it leaves them as they are.
			If CollegeDraftRound = 1 And intPick = 1 Then

				'CURRENT LOGO
					tmp1 = ""
					' The 156px logo is shifted up by 56px inside a 43px container that has
					' overflow hidden, so only a horizontal band from the logo's middle is
					' visible.
					tmp1 = "<div style ='background-color:" & sColor2 & "; width:156px; height:43px'>"
						tmp1 = tmp1 & "<div style='overflow:hidden; position:relative; width:156px; height:43px'>"
							tmp1 = tmp1 & "<img style='height:156px; width:156px; position:absolute; left:0px; top:-56px' src='disk://graphics/logos/" & sLogo(intOrder(intPick)) & "'>"
						tmp1 = tmp1 & "</div>"
					tmp1 = tmp1 & "</div>"
				g_webUI.html("#currentlogo1", tmp1, False)

				tmp1 = ""
				tmp1 = "<label style='font-family:League Spartan; font-size:18px; width:156px; display:block; text-align:center'>" & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
				g_webUI.html("#currentteam1", tmp1, False)

				tmp1 = ""
				tmp1 = "<img style='height:140px; width:140px' src='disk://graphics/logos/" & sLogo(intOrder(intPick)) & "'>"
				g_webUI.html("#currentlogo2", tmp1, False)

				tmp1 = ""
				' The same markup goes into both the left and right big boards, using the primary
				' color behind the sideboard texture.
				tmp1 = "<div style='background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/large_sideboards.png); width:258px; height:356px;'>"
					tmp1 = tmp1 & "<div style='overflow:hidden; position:relative; width:258px; height:356px'>"
						tmp1 = tmp1 & "<img style='position:absolute; left:-21px; top:28px' src=disk://graphics/logos/" & sLogo(intOrder(intPick)) & ">"
					tmp1 = tmp1 & "</div>"
				tmp1 = tmp1 & "</div>"
				g_webUI.html("#displayleftbigboard", tmp1, False)
				g_webUI.html("#displayrightbigboard", tmp1, False)

				tmp1 = ""
				' The main board is only a colored backdrop in the secondary color, with no team
				' text.
				tmp1 = "<div style='background-color:" & sColor2 & "; background-image:url(app://html/images/collegedraft/mainboard_main.png); width:1198px; height:182px;'>"
				tmp1 = tmp1 & "</div>"
				g_webUI.html("#displaymainboard", tmp1, False)

				tmp1 = ""
				tmp1 = tmp1 & "<marquee style = 'background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
					tmp1 = tmp1 & "<div style = 'margin-top:-7px'>"
						tmp1 = tmp1 & "<label style='font-family:Oswald; font-size:65px; color:white'>" & UCase(TeamList.Item(intOrder(intPick)).GetCityName) & " " & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
					tmp1 = tmp1 & "</div>"
				tmp1 = tmp1 & "</marquee>"
				g_webUI.html("#displayleftsmallboard", tmp1, False)

				tmp1 = ""
				tmp1 = tmp1 & "<marquee style = 'background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
					tmp1 = tmp1 & "<div style = 'margin-top:-7px'>"
						' Ten non-breaking spaces are placed ahead of the name, so the right
						' marquee's text starts offset from the left one.
						tmp1 = tmp1 & "<label style='font-family:Oswald; font-size:65px; color:white'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & UCase(TeamList.Item(intOrder(intPick)).GetCityName) & " " & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
					tmp1 = tmp1 & "</div>"
				tmp1 = tmp1 & "</marquee>"
				g_webUI.html("#displayrightsmallboard", tmp1, False)

				tmp1 = ""
				tmp1 = "<label style='font-size:20px; width:410px; color:white; display:block; text-align:center'>" & UCase(TeamList.Item(intOrder(intPick)).GetCityName & " " & TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
				g_webUI.html("#currentteam2", tmp1, False)

				tmp1 = ""
				tmp1 = "<label style='font-family:League Spartan; font-size:18px; color:white'>" & "RD" & CollegeDraftRound & "</label>"
				g_webUI.html("#currentround1", tmp1, False)

				tmp1 = ""
				tmp1 = "<label style='font-size:20px; color:white'>" & "ROUND " & CollegeDraftRound & "</label>"
				g_webUI.html("#currentround2", tmp1, False)

				tmp1 = ""
				tmp1 = "<label style='font-family:League Spartan; font-size:18px; color:white'>" & intPick & "</label>"
				g_webUI.html("#currentpick1", tmp1, False)

				tmp1 = ""

				tmp1 = "<label style='font-size:20px; color:white'>" & "PICK " & intPick & "</label>"
				g_webUI.html("#currentpick2", tmp1, False)

				tmp1 = ""
				' The logo is cropped to 79px high, with a scrolling team name drawn over it at
				' 0.3 opacity.
				tmp1 = tmp1 & "<div style='background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_middle.png); width:147px; height:79px'>"
					tmp1 = tmp1 & "<div style='overflow:hidden; position:relative; width:125px; height:79px'>"
						tmp1 = tmp1 & "<img style='position:absolute; left:11px; top:-23px; width:125px; height:125px' src=disk://graphics/logos/" & sLogo(intOrder(intPick)) & ">"
						tmp1 = tmp1 & "<marquee style='width:146px; height:79px' behavior='scroll' direction='left'>"
							tmp1 = tmp1 & "<div style = 'margin-top:-12px'>"
								tmp1 = tmp1 & "<label style='font-family:Oswald; font-size:65px; color:white; opacity:0.3'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & UCase(TeamList.Item(intOrder(intPick)).GetCityName) & " " & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
							tmp1 = tmp1 & "</div>"
						tmp1 = tmp1 & "</marquee>"
					tmp1 = tmp1 & "</div>"
				tmp1 = tmp1 & "</div>"
				g_webUI.html("#displaymiddlesmallboard", tmp1, False)
			End If
		End If

		' Fills the two upcoming-team abbreviations, blanking whichever would fall past the last
		' pick. With 64 picks, pick 63 shows one abbreviation and pick 64 shows none. When intPick
		' is beyond the last pick, no branch matches and the previous values stay.
		If intPick <= (League.NumTeams * 2) - 2 Then
			lNextAbb(1) = TeamList.Item(intOrder(intPick + 1)).GetTeamAbbrev
			lNextAbb(2) = TeamList.Item(intOrder(intPick + 2)).GetTeamAbbrev
		ElseIf intPick = (League.NumTeams * 2) - 1 Then
			lNextAbb(1) = TeamList.Item(intOrder(intPick + 1)).GetTeamAbbrev
			lNextAbb(2) = ""
		ElseIf intPick = (League.NumTeams * 2) Then
			lNextAbb(1) = ""
			lNextAbb(2) = ""
		End If

		tmp1 = ""
		tmp1 = "<label style='font-family:League Spartan; font-size:20px; width:85px; color:gray; display:block; text-align:center'>" & lNextAbb(1) & "</label>"
		g_webUI.html("#next1", tmp1, False)

		tmp1 = ""
		tmp1 = "<label style='font-family:League Spartan; font-size:20px; width:85px; color:silver; display:block; text-align:center'>" & lNextAbb(2) & "</label>"
		g_webUI.html("#next2", tmp1, False)

		' Runs only while the draft is active. CheckPickStatus is called before MakeComputerPick.
		If bDraftIsGoing = True Then
			Call CheckPickStatus()
			Call MakeComputerPick()
		End If

	End Sub

	''' <summary>
	''' Rebuilds the ticker strip from the current contents of intOrder instead of shifting it. Slot
	''' 1 is the pick at intPick itself. The pick numbers in lNextPickNum are not recomputed and are
	''' reused as they stand.
	''' </summary>
	Private Sub ShowPostTradeDraftBoard()
		Dim i As Integer
		Dim tmp1 As String

		lNextPick(1) = UCase(TeamList.Item(intOrder(intPick)).GetTeamName)
		lNextLogo(1) = sLogo(intOrder(intPick))

		' Each later slot is blanked once its offset from intPick passes the last pick,
		' League.NumTeams * 2. With 64 picks and intPick = 63, slot 2 shows pick 64 and slots 3
		' and 4 are empty.
		If intPick + 1 > (League.NumTeams * 2) Then
			lNextPick(2) = ""
			lNextLogo(2) = ""
		Else
			lNextPick(2) = UCase(TeamList.Item(intOrder(intPick + 1)).GetTeamName)
			lNextLogo(2) = sLogo(intOrder(intPick + 1))
		End If

		If intPick + 2 > (League.NumTeams * 2) Then
			lNextPick(3) = ""
			lNextLogo(3) = ""
		Else
			lNextPick(3) = UCase(TeamList.Item(intOrder(intPick + 2)).GetTeamName)
			lNextLogo(3) = sLogo(intOrder(intPick + 2))
		End If

		If intPick + 3 > (League.NumTeams * 2) Then
			lNextPick(4) = ""
			lNextLogo(4) = ""
		Else
			lNextPick(4) = UCase(TeamList.Item(intOrder(intPick + 3)).GetTeamName)
			lNextLogo(4) = sLogo(intOrder(intPick + 3))
		End If

		' The rendering is the same as in ShowDraftBoard, so both routines fill the same element
		' ids.
		For i = 1 To 4
			tmp1 = ""
			tmp1 = "<label style='font-size:16px; color:white; margin-left:1px'><b>" & lNextPickNum(i) & "</b></label>"
			g_webUI.html("#nextpicknum" & i, tmp1, False)

			tmp1 = ""
			If lNextLogo(i) = "" Then
				tmp1 = ""
			Else
				tmp1 = "<img style='height:30px; width:30px; margin-top:-4px' src='disk://graphics/logos/" & lNextLogo(i) & "'>"
			End If
			g_webUI.html("#nextlogo" & i, tmp1, False)

			tmp1 = ""
			tmp1 = "<label style='font-size:16px'>&nbsp;<b>" & lNextPick(i) & "</b></label>"
			g_webUI.html("#nextpick" & i, tmp1, False)
		Next

		' The round boundary, clock reset and end-of-draft handling match ShowDraftBoard, so
		' either routine can be the one that crosses into a new round.
		If intPick = intNumTeams + 1 Or intPick = (intNumTeams * 2) + 1 Then
			iCPUPickTime = 0
			iCPUPick = 0
			If intPick = intNumTeams + 1 Then
				CollegeDraftRound = 2
			ElseIf intPick = (intNumTeams * 2) + 1 Then
				CollegeDraftRound = 3
			End If

			If CollegeDraftRound = 1 Then
				intQSeconds = 300
				intMinutes = 5
				intSeconds = 0
			ElseIf CollegeDraftRound = 2 Then
				intQSeconds = 120
				intMinutes = 2
				intSeconds = 0
			Else
				intQSeconds = 0
				intMinutes = 0
				intSeconds = 0
				g_webUI.html("#displayboardclock", "", False)
				g_webUI.html("#displaybottomclock", "", False)
			End If

			If CollegeDraftRound > 2 Then
				bCPUFinish = False
				bSkipping = False
				bDraftIsGoing = False
				DraftClockTimer.Enabled = False
				g_webUI.executeJavaScript("vbEndDraft()")
			End If
		End If

		' Unlike ShowDraftBoard, the current-team boards are repainted on every call while round 1
		' or 2 is active. This way the team now holding intPick is shown in its own colors and
		' logo.
		If CollegeDraftRound <= 2 Then
			sColor1 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(intOrder(intPick)).PrimeColor))
			sColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(intOrder(intPick)).SecondColor))

			tmp1 = ""

			'CURRENT LOGO
				tmp1 = "<div style ='background-color:" & sColor2 & "; width:156px; height:43px'>"
					tmp1 = tmp1 & "<div style='overflow:hidden; position:relative; width:156px; height:43px'>"
						tmp1 = tmp1 & "<img style='height:156px; width:156px; position:absolute; left:0px; top:-56px' src='disk://graphics/logos/" & sLogo(intOrder(intPick)) & "'>"
					tmp1 = tmp1 & "</div>"
				tmp1 = tmp1 & "</div>"
			g_webUI.html("#currentlogo1", tmp1, False)

			tmp1 = ""
			tmp1 = "<label style='font-family:League Spartan; font-size:18px; width:156px; display:block; text-align:center'>" & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
			g_webUI.html("#currentteam1", tmp1, False)

			tmp1 = ""
			tmp1 = "<img style='height:140px; width:140px' src='disk://graphics/logos/" & sLogo(intOrder(intPick)) & "'>"
			g_webUI.html("#currentlogo2", tmp1, False)

			tmp1 = ""

			tmp1 = "<div style='background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/large_sideboards.png); width:258px; height:356px;'>"
				tmp1 = tmp1 & "<div style='overflow:hidden; position:relative; width:258px; height:356px'>"
					tmp1 = tmp1 & "<img style='position:absolute; left:-21px; top:28px' src=disk://graphics/logos/" & sLogo(intOrder(intPick)) & ">"
				tmp1 = tmp1 & "</div>"
			tmp1 = tmp1 & "</div>"
			g_webUI.html("#displayleftbigboard", tmp1, False)
			g_webUI.html("#displayrightbigboard", tmp1, False)

			tmp1 = ""

			tmp1 = "<div style='background-color:" & sColor2 & "; background-image:url(app://html/images/collegedraft/mainboard_main.png); width:1198px; height:182px;'>"
			tmp1 = tmp1 & "</div>"
			g_webUI.html("#displaymainboard", tmp1, False)

			tmp1 = ""

			tmp1 = tmp1 & "<marquee style = 'background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
				tmp1 = tmp1 & "<div style = 'margin-top:-7px'>"
					tmp1 = tmp1 & "<label style='font-family:Oswald; font-size:65px; color:white'>" & UCase(TeamList.Item(intOrder(intPick)).GetCityName) & " " & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
				tmp1 = tmp1 & "</div>"
			tmp1 = tmp1 & "</marquee>"
			g_webUI.html("#displayleftsmallboard", tmp1, False)

			tmp1 = ""

			tmp1 = tmp1 & "<marquee style = 'background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_sideboards.png); width:354px; height:91px' behavior='scroll' direction='left'>"
				tmp1 = tmp1 & "<div style = 'margin-top:-7px'>"
					tmp1 = tmp1 & "<label style='font-family:Oswald; font-size:65px; color:white'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & UCase(TeamList.Item(intOrder(intPick)).GetCityName) & " " & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
				tmp1 = tmp1 & "</div>"
			tmp1 = tmp1 & "</marquee>"
			g_webUI.html("#displayrightsmallboard", tmp1, False)

			tmp1 = ""
			' UCase is applied to the joined city and team name, which gives the same text as
			' upper-casing each part separately.
			tmp1 = "<label style='font-size:20px; width:410px; color:white; display:block; text-align:center'>" & UCase(TeamList.Item(intOrder(intPick)).GetCityName & " " & TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
			g_webUI.html("#currentteam2", tmp1, False)

			tmp1 = ""
			tmp1 = "<label style='font-family:League Spartan; font-size:18px; color:white'>" & "RD" & CollegeDraftRound & "</label>"
			g_webUI.html("#currentround1", tmp1, False)

			tmp1 = ""
			tmp1 = "<label style='font-size:20px; color:white'>" & "ROUND " & CollegeDraftRound & "</label>"
			g_webUI.html("#currentround2", tmp1, False)

			tmp1 = ""
			tmp1 = "<label style='font-family:League Spartan; font-size:18px; color:white'>" & intPick & "</label>"
			g_webUI.html("#currentpick1", tmp1, False)

			tmp1 = ""

			tmp1 = "<label style='font-size:20px; color:white'>" & "PICK " & intPick & "</label>"
			g_webUI.html("#currentpick2", tmp1, False)

			tmp1 = ""
			tmp1 = tmp1 & "<div style='background-color:" & sColor1 & "; background-image:url(app://html/images/collegedraft/small_middle.png); width:147px; height:79px'>"
				tmp1 = tmp1 & "<div style='overflow:hidden; position:relative; width:125px; height:79px'>"
					tmp1 = tmp1 & "<img style='position:absolute; left:11px; top:-23px; width:125px; height:125px' src=disk://graphics/logos/" & sLogo(intOrder(intPick)) & ">"
					tmp1 = tmp1 & "<marquee style='width:146px; height:79px' behavior='scroll' direction='left'>"
						tmp1 = tmp1 & "<div style = 'margin-top:-12px'>"
							tmp1 = tmp1 & "<label style='font-family:Oswald; font-size:65px; color:white; opacity:0.3'>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & UCase(TeamList.Item(intOrder(intPick)).GetCityName) & " " & UCase(TeamList.Item(intOrder(intPick)).GetTeamName) & "</label>"
						tmp1 = tmp1 & "</div>"
					tmp1 = tmp1 & "</marquee>"
				tmp1 = tmp1 & "</div>"
			tmp1 = tmp1 & "</div>"
			g_webUI.html("#displaymiddlesmallboard", tmp1, False)
		End If

		' Uses the same three cases as ShowDraftBoard, reading from the current intOrder, so the
		' upcoming abbreviations follow the order as it stands now.
		If intPick <= (League.NumTeams * 2) - 2 Then
			lNextAbb(1) = TeamList.Item(intOrder(intPick + 1)).GetTeamAbbrev
			lNextAbb(2) = TeamList.Item(intOrder(intPick + 2)).GetTeamAbbrev
		ElseIf intPick = (League.NumTeams * 2) - 1 Then
			lNextAbb(1) = TeamList.Item(intOrder(intPick + 1)).GetTeamAbbrev
			lNextAbb(2) = ""
		ElseIf intPick = (League.NumTeams * 2) Then
			lNextAbb(1) = ""
			lNextAbb(2) = ""
		End If

		tmp1 = ""
		tmp1 = "<label style='font-family:League Spartan; font-size:20px; width:85px; color:gray; display:block; text-align:center'>" & lNextAbb(1) & "</label>"
		g_webUI.html("#next1", tmp1, False)

		tmp1 = ""
		tmp1 = "<label style='font-family:League Spartan; font-size:20px; width:85px; color:silver; display:block; text-align:center'>" & lNextAbb(2) & "</label>"
		g_webUI.html("#next2", tmp1, False)

		' Resumes normal pick handling after the repaint, but only if the draft is still active.
		If bDraftIsGoing = True Then
			Call CheckPickStatus()
			Call MakeComputerPick()
		End If

	End Sub

End Class
