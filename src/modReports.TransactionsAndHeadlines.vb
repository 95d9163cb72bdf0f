' Writes two static HTML pages into the current save's folder: a dated list of league transactions
' and a list of high-value news headlines. Both subs work the same way. They fill in default paths
' and create the target folder if needed, then open file number 4 for output and write a fixed
' page head plus optional custom markup. Each builds its table body in a StringBuilder and writes
' it with a shared footer before closing the file. Because both use file number 4, neither may be
' called while that number is open elsewhere.
Partial Module modReports

	''' <summary>
	''' Parameters are ByRef, so a blank value passed in is replaced with its default in the
	''' caller's variable too. sPath is joined directly between the save name and the file name, so
	''' it must begin and end with a backslash.
	''' </summary>
	Public Sub CreateTransactionReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")

		Dim sText As New Text.StringBuilder
		Dim sTempText As String
		Dim t As Integer
		Dim tt As Integer
		Dim g As Integer

		If sPath = "" Then sPath = "\HTML\"

		If sLogo = "" Then sLogo = League.GetLogoPath
		If sImage = "" Then sImage = "../../../HTML/images/"

		'* Check if Transactions Directory exists under Saves
		If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath, vbDirectory) = "" Then
			' MkDir creates only the last folder level, so the save folder itself must already
			' exist.
			MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath)
		End If

		' OpenMode.Output truncates any existing Transactions.html, so each call rebuilds the
		' whole page.
		FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & "Transactions.html", OpenMode.Output)
		PrintLine(4, "<html>")
		PrintLine(4, "<head>")
		PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
		PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
		PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
		PrintLine(4, "<title>" & League.SeasonID & " " & League.GetLeagueName(0) & " Transactions</title>")
		PrintLine(4, "<style>")
		PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
		PrintLine(4, "a:hover {color:#999999; !important;}")
		PrintLine(4, "</style>")
		PrintLine(4, "</head>")
		PrintLine(4, "<body style='background-color:#F6F6F6'>")
		PrintLine(4, "<font face='Roboto'>")
		' Optional per-save markup is copied verbatim into the body ahead of the grid, so it can
		' add styles or banners to the page.
		If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
			fileReader = My.Computer.FileSystem.
							ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")
			PrintLine(4, fileReader)
		End If
		PrintLine(4, "<div class='ui three column grid'>")
		PrintLine(4, "<div class='ui column' style='width:10%'>")
		PrintLine(4, "</div>")
		PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
		PrintLine(4, "<h2><font face='Roboto'>" & League.SeasonID & " Transactions</font></h2>")
		PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")

		' For days up to 363, days are listed newest first from the current day down to 1, and
		' then days 365 and 364 are appended. For later days the other branch runs, which lists
		' only from the current day down to 364.
		If League.GameDate <= 363 Then
			For t = League.GameDate To 1 Step -1
				tt = 0
				' Scans backward over indexes Count down to 1. Setting g to 1 when an older entry
				' is reached makes Next step it to 0 and end the scan. This is only correct if
				' TransactionList is ordered by ascending GameDate; an out-of-order entry would be
				' skipped.
				For g = TransactionList.Count To 1 Step -1
					' Entries whose TeamID lies outside 1 to 64 are left off the page.
					If TransactionList(g).GameDate = t And TransactionList(g).TeamID >= 1 And TransactionList(g).TeamID <= 64 Then
						tt = tt + 1
						' The date heading is written only before the first matching entry, so
						' days without transactions produce no rows.
						If tt = 1 Then
							sText.Append("<tr><td><b>" & ConvertFullDate(t, False) & "</b></td></tr>")
						End If
						sTempText = TransactionList.Item(g).GetAction
						' Renaming the tag start turns any anchor in the action text into an
						' unknown element, so its text shows without acting as a link.
						sTempText = sTempText.Replace("<a", "<aa")
						sText.Append("<tr><td><image src='" & sLogo & TeamList.Item(TransactionList(g).TeamID).GetLogoPath & "' height='15' width='15'> " & sTempText & "</td></tr>")
					ElseIf TransactionList(g).GameDate < t Then
						g = 1
					End If
				Next
				' An empty row separates one day's group from the next.
				If tt > 0 Then sText.Append("<tr><td></td></tr>")
			Next

			' SeasonID is lowered only while days 365 and 364 are formatted, so ConvertFullDate
			' labels them with the previous season's year. It is restored right after the loop.
			League.SeasonID = League.SeasonID - 1
			For t = 365 To 364 Step -1
				tt = 0
				For g = TransactionList.Count To 1 Step -1
					If TransactionList(g).GameDate = t And TransactionList(g).TeamID >= 1 And TransactionList(g).TeamID <= 64 Then
						tt = tt + 1
						If tt = 1 Then
							sText.Append("<tr><td><b>" & ConvertFullDate(t, False) & "</b></td></tr>")
						End If
						sTempText = TransactionList.Item(g).GetAction
						sTempText = sTempText.Replace("<a", "<aa")
						sText.Append("<tr><td><image src='" & sLogo & TeamList.Item(TransactionList(g).TeamID).GetLogoPath & "' height='15' width='15'> " & sTempText & "</td></tr>")
					ElseIf TransactionList(g).GameDate < t Then
						g = 1
					End If
				Next
				' No spacer follows day 364 because it is the last group on the page.
				If Not t = 364 And tt > 0 Then sText.Append("<tr><td></td></tr>")
			Next
			League.SeasonID = League.SeasonID + 1

		Else
			For t = League.GameDate To 364 Step -1
				tt = 0

				' Here the headings for 364 and 365 are written before scanning, so they appear
				' even when nothing matches, and a day above 365 gets no heading. For example,
				' with SeasonID 2024, day 364 reads June 18, 2025.
				If t = 364 Then
					sText.Append("<tr><td><b>June 18, " & League.SeasonID + 1 & "</b></td></tr>")
				ElseIf t = 365 Then
					sText.Append("<tr><td><b>June 19, " & League.SeasonID + 1 & "</b></td></tr>")
				End If

				For g = TransactionList.Count To 1 Step -1
					If TransactionList(g).GameDate = t And TransactionList(g).TeamID >= 1 And TransactionList(g).TeamID <= 64 Then
						tt = tt + 1
						sTempText = TransactionList.Item(g).GetAction
						sTempText = sTempText.Replace("<a", "<aa")
						sText.Append("<tr><td><image src='" & sLogo & TeamList.Item(TransactionList(g).TeamID).GetLogoPath & "' height='15' width='15'> " & sTempText & "</td></tr>")
					ElseIf TransactionList(g).GameDate < t Then
						g = 1
					End If
				Next
				If tt > 0 Then sText.Append("<tr><td></td></tr>")
			Next
		End If
		sText.Append("</tbody>")
		PrintLine(4, sText.ToString)
		PrintLine(4, "</table>")
		PrintLine(4, "<br><table width='100%'>")
		PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='Northbridge Games' href='http://www.northbridgegames.example'>http: //www.northbridgegames.example</a></td></tr>")
		PrintLine(4, "</table>")
		PrintLine(4, "</div>")
		PrintLine(4, "<div class='ui column' style='width:10%'>")
		PrintLine(4, "</div>")
		PrintLine(4, "</div>")
		PrintLine(4)

		PrintLine(4, "</body>")
		PrintLine(4)

		PrintLine(4, "</html>")
		' Closing file number 4 frees it for the headline report, which opens the same number.
		FileClose(4)

	End Sub

	''' <summary>
	''' Uses the same parameter defaults and folder setup as the transaction report, but the page
	''' lists stored news stories.
	''' </summary>
	Public Sub CreateHeadlineReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")

		Dim dl As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
		Dim sText As New Text.StringBuilder
		Dim tc As String

		If sPath = "" Then sPath = "\HTML\"
		If sLogo = "" Then sLogo = League.GetLogoPath
		If sImage = "" Then sImage = "../../../HTML/images/"

		'* Check if Headline Directory exists under Saves
		If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath, vbDirectory) = "" Then
			MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath)
		End If

		' Output mode overwrites any previous Headlines.html.
		FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & sPath & "Headlines.html", OpenMode.Output)

		PrintLine(4, "<html>")
		PrintLine(4, "<head>")
		PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
		PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
		PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
		PrintLine(4, "<title>" & League.SeasonID & " " & League.GetLeagueName(0) & " Headlines</title>")
		PrintLine(4, "<style>")
		PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
		PrintLine(4, "a:hover {color:#999999; !important;}")
		PrintLine(4, "</style>")
		PrintLine(4, "</head>")
		PrintLine(4, "<body style='background-color:#F6F6F6'>")
		PrintLine(4, "<font face='Roboto'>")
		If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt") Then
			fileReader = My.Computer.FileSystem.
							ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName(0) & "\Website\custom\custom.txt")
			PrintLine(4, fileReader)
		End If
		PrintLine(4, "<div class='ui three column grid'>")
		PrintLine(4, "<div class='ui column' style='width:10%'>")
		PrintLine(4, "</div>")
		PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
		PrintLine(4, "<h2><font face='Roboto'>" & League.SeasonID & " Headlines</font></h2>")
		PrintLine(4, "<table class='ui small basic table' style='width:100%;'>")

		' Only stories with a StoryValue of at least 10 for league 1 are read, newest day first,
		' so the rows need no further sorting.
		dl = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE  StoryValue >= 10 AND League = 1 ORDER BY Day DESC")
		For Each dr As Dictionary(Of String, Object) In dl
			' A story tied to a team gets a bar in that team's primary colour with its logo. Its
			' title links to the page of the player given by RefID, so RefID must be a valid
			' PlayerList key whenever MainTeam is above 0.
			If dr.Item("MainTeam") > 0 Then
				' PrimeColor holds an OLE colour with red in the low byte. FromOle turns it into a
				' Color and ToHtml into an HTML colour string, so an OLE value of 255 becomes pure
				' red.
				tc = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(dr.Item("MainTeam")).PrimeColor))
				sText.Append("<tr style='background-color:" & tc & "; color:white;'><td style='font-size:15px'><image src='" & sLogo & TeamList.Item(dr.Item("MainTeam")).GetLogoPath & "' height='15' width='15'> <a style='color:white ;text-decoration: none' href=" & PlayerList.Item(dr.Item("RefID")).GetUniqueID() & ".html>" & dr.Item("Title") & "</a></td></tr>")

			Else
				' Stories without a team use a black bar with the league logo and an unlinked
				' title.
				sText.Append("<tr style='background-color:black; color:white;'><td style='font-size:15px'><image src='" & sLogo & League.GetLeagueLogoPath(1) & "' height='15' width='15'> " & dr.Item("Title") & "</td></tr>")
			End If
			' Each story takes three rows: title, story text, then the short date from the Day
			' column.
			sText.Append("<tr style='background-color:white;'><td style='font-size:13px'>" & dr.Item("Story") & "</td></tr>")
			sText.Append("<tr style='background-color:white; color:gray;'><td style='font-size:11px'>" & ConvertShortDate(dr.Item("Day")) & "</td></tr>")
		Next

		sText.Append("</tbody>")

		PrintLine(4, sText.ToString)
		PrintLine(4, "</table>")
		PrintLine(4, "<br><table width='100%'>")
		PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: Pro Basketball | <a alt='Northbridge Games' href='http://www.northbridgegames.example'>http: //www.northbridgegames.example</a></td></tr>")
		PrintLine(4, "</table>")
		PrintLine(4, "</div>")
		PrintLine(4, "<div class='ui column' style='width:10%'>")
		PrintLine(4, "</div>")
		PrintLine(4, "</div>")
		PrintLine(4)

		PrintLine(4, "</body>")
		PrintLine(4)

		PrintLine(4, "</html>")
		FileClose(4)

	End Sub

End Module
