' Removes the still-unplayed games of playoff series that one side has already clinched, one
' league per call. UpdateBrackets first turns the shared day counter intDay into a round number,
' using day windows that differ by iLeague. It then uses sPlayoffType to choose how that round's
' pairings are formed: by seed and conference, or by position in TeamList. For each pairing it
' compares the home team's PlayoffWins and PlayoffLosses with the series length. Once a side has
' clinched, it deletes that pairing's games that have a HomeScore of 0 from ScheduleList. Later
' rounds find their teams through StillInPlayoffs, so those flags must already reflect earlier
' results when this runs.
Partial Public Class CPlayoffScheduleMaker
#Region "Brackets"

	''' <summary>
	''' Takes a league number and reads intDay, sPlayoffType, League.NumTeams and TeamList; the only
	''' thing it changes is ScheduleList. If sPlayoffType matches none of the five format strings
	''' tested below, nothing changes. Nothing changes either when the chosen format has no branch
	''' for the computed round, for example 7-7 in round 3.
	''' </summary>
	Private Sub UpdateBrackets(ByVal iLeague As Integer)
		'Formats for Playoffs:
		'<Best of N>-<Best of M>-<Best of O>... for *-team playoffs

		'a pointer to which type of series we're currently going to play
		'1 = quarterfinals, 2 = semifinals, 3 = finals (for 7-7-7), continuing for 8, 16, ...-team playoffs
		'1 = wildcards, 2 = first round, 3* = quarterfinals ... (for 1-1-3) and for 16+ team playoffs

		Dim iPlayoffRound As Integer

		' League 1 has four day windows, so it is the only league that can get round 4. Round 4 is
		' handled only by the 7-7-7-7 format.
		If iLeague = 1 Then
			' Math.Truncate drops the fraction, so the test is against 311: day 311 is still round
			' 1 and day 312 starts round 2.
			If intDay <= Math.Truncate(311.4) Then
				iPlayoffRound = 1

			ElseIf intDay <= Math.Truncate(325.4) Then
				' Days 312 to 325 land here; for example, intDay 320 fails the first test and
				' passes this one, giving round 2.
				iPlayoffRound = 2

			ElseIf intDay <= Math.Truncate(339.4) Then
				' Days 326 to 339 give round 3, since Truncate(339.4) is 339.
				iPlayoffRound = 3

			ElseIf intDay > Math.Truncate(339.4) Then
				' Any day after 339 gives round 4, whatever its size, so every later day keeps
				' returning round 4.
				iPlayoffRound = 4

			End If
		ElseIf iLeague = 2 Then
			' League 2 uses shorter windows: round 1 runs through day 307 and round 2 covers days
			' 308 and 309.
			If intDay <= Math.Truncate(307.4) Then
				iPlayoffRound = 1

			ElseIf intDay <= Math.Truncate(309.4) Then
				iPlayoffRound = 2

			ElseIf intDay > Math.Truncate(310.4) Then
				' Truncate(310.4) is 310, so this branch gives round 3 from day 311 on.
				iPlayoffRound = 3

			End If
		Else
			' Every league other than 1 and 2 gets only two rounds. This includes the 3-5 leagues,
			' whose team blocks are computed from iLeague further down. Round 1 runs through day
			' 340.
			If intDay <= Math.Truncate(340.4) Then
				iPlayoffRound = 1

			ElseIf intDay > Math.Truncate(341.4) Then
				' Truncate(341.4) is 341, so round 2 applies from day 342 on.
				iPlayoffRound = 2

			End If
		End If

		' iHome and iVisitor hold TeamID values that are later used directly as TeamList indexes,
		' so this code relies on a team's TeamID equalling its position in TeamList.
		Dim iHome As Integer
		Dim iVisitor As Integer
		' j walks teams in TeamList, i walks ScheduleList entries, and k walks games within one
		' entry.
		Dim j As Integer
		Dim k As Integer
		Dim i As Integer

		'7-7, 3 series
		If sPlayoffType = "7-7" Then
			' Round 1 of 7-7 has one series per conference, seed 1 against seed 2, so the finals
			' in round 2 are the only other series.
			If iPlayoffRound = 1 Then
				'series #1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) And (TeamList(j).ConferenceID = 1) Then
						' If more than one team matches, the one later in TeamList wins, because
						' each match overwrites iHome.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 2) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' A best-of-seven ends when either side reaches four wins. The visitor's wins are
				' the home team's losses, so testing only the home team's record covers both
				' sides. Example: home at 4-1 or 2-4 passes; home at 3-3 does not, and its games
				' stay.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					' The cleanup is limited to ScheduleList entries 299 through 352; games stored
					' in any other entry are not touched.
					For i = 299 To 352
						' The For limit is read once when the loop starts, so after a Delete the
						' list can hold fewer items than the limit says.
						For k = 1 To ScheduleList(i).Count
							' This guard keeps Item(k) from being read past the end once deletions
							' have shortened the list. For a list of 5 items with one deleted, k =
							' 5 is skipped.
							If k <= ScheduleList(i).Count Then
								' The pair can be stored with either team as Home, so both
								' orientations are matched; this branch is the one where the
								' bracket's home team is Home.
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									' Only a game whose HomeScore is still 0 is treated as
									' unplayed and removed. Games with a recorded home score are
									' kept as results.
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										' Only this pairing's rows are removed; games of other
										' series in the same entry stay.
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									' This is the same removal for rows where the bracket's home
									' team is listed as Visitor.
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2 runs the same test: its seed 1 hosts its seed 2.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 2) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' iHome now holds the conference 2 team, so this clinch test uses that series'
				' record and not the one above.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If


			ElseIf iPlayoffRound = 2 Then
				'series #1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs)) Or _
					(TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						' After round 1, only one of seeds 1 and 2 in each conference should still
						' have StillInPlayoffs set. The conference 1 survivor becomes home and the
						' conference 2 survivor the visitor. And binds tighter than Or, so each
						' seed test is paired with its own StillInPlayoffs check before the
						' conference test applies.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs)) Or _
					 (TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						' Either seed 1 or seed 2 of conference 2 can end up as the visitor,
						' depending on who survived round 1.
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Example: the conference 1 survivor at 4-0 against conference 2 triggers removal
				' of the rest of the finals.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If
			End If


		ElseIf sPlayoffType = "7-7-7" Then
			' In 7-7-7, each conference has a four-team bracket: seed 1 plays seed 4 and seed 2
			' plays seed 3. That gives four round 1 series, each checked and cleaned up on its
			' own.
			If iPlayoffRound = 1 Then

				'series #1 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) And (TeamList(j).ConferenceID = 1) Then
						' The higher seed of each pairing is always put in iHome, so the clinch
						' test below reads the higher seed's record.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 4) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Example: if seed 4 has beaten seed 1 four times, seed 1's PlayoffLosses is 4, so
				' the test passes even though the home team lost.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 2) And (TeamList(j).ConferenceID = 1) Then
						' Same conference, other half of the bracket: seed 2 hosts seed 3.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 3) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' This test covers only the 2-3 series; the 1-4 series was handled on its own just
				' above.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #1 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2 repeats the 1-4 pairing with ConferenceID 2.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 4) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Each series block ends by cleaning its own pair, so one series finishing early
				' never removes games of an unfinished one.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 2) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2's 2-3 pairing is the last round 1 series for this format.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 3) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Four wins for either side ends the 2-3 series in conference 2.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

			ElseIf iPlayoffRound = 2 Then

				'series #1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs)) Or _
					(TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs)) And _
				 (TeamList(j).ConferenceID = 1) Then

						' In round 2, the 1-4 survivor hosts the 2-3 survivor inside conference 1.
						' For example, if seeds 4 and 2 won their first-round series, seed 4
						' becomes home and seed 2 the visitor.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (((TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs)) Or _
				  (TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs)) And _
				  (TeamList(j).ConferenceID = 1) Then
						' Only the seed that won the 2-3 series still has StillInPlayoffs, so it
						' alone becomes the visitor.
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' The conference final is also best of seven, so the same four-win test applies.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs)) Or _
					(TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						' Conference 2's final uses the same split: the 1-4 survivor is home and
						' the 2-3 survivor is the visitor.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (((TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs)) Or _
					  (TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs)) And _
					  (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Here iHome is conference 2's 1-4 survivor, so this checks that conference's
				' final only.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If


			ElseIf iPlayoffRound = 3 Then

				'finals
				For j = 1 To League.NumTeams

					'top of the bracket
					If (((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs)) Or _
					(TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						' In the 7-7-7 finals, any surviving seed from 1 to 4 can represent
						' conference 1, and it is always listed as home. Conference 2's survivor
						' is the visitor.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs)) Or _
					  (TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					  (TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
					  (TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs)) And _
					  (TeamList(j).ConferenceID = 2) Then
						' Conference 2's survivor becomes the visitor whatever its seed.
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Once the finals are clinched, the remaining unplayed finals games in entries 299
				' to 352 are removed.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If
			End If

		ElseIf sPlayoffType = "7-7-7-7" Then
			' In 7-7-7-7, the eight seeds of each conference pair as 1-8, 2-7, 3-6 and 4-5. That
			' gives eight first-round series across both conferences, and each runs its own find,
			' test and delete.
			If iPlayoffRound = 1 Then

				'series #1 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) And (TeamList(j).ConferenceID = 1) Then
						' In each of these pairings the better seed is home and the worse seed is
						' the visitor.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 8) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Example: seed 8 at 4-3 over seed 1 means seed 1 has 4 losses, so the leftover
				' games of this pair are removed.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 2) And (TeamList(j).ConferenceID = 1) Then
						' In the second pairing of conference 1, seed 2 hosts seed 7.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 7) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #3 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 3) And (TeamList(j).ConferenceID = 1) Then
						' Seed 3 hosts seed 6; the winner meets the 2-7 winner in round 2.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 6) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #4 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 4) And (TeamList(j).ConferenceID = 1) Then
						' Seed 4 hosts seed 5; the winner meets the 1-8 winner in round 2.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 5) And (TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #1 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2 starts its four pairings with seed 1 against seed 8.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 8) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 2) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2, seed 2 against seed 7.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 7) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #3 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 3) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2, seed 3 against seed 6.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 6) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #4 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 4) And (TeamList(j).ConferenceID = 2) Then
						' Conference 2, seed 4 against seed 5, the last first-round series.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 5) And (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

			ElseIf iPlayoffRound = 2 Then

				'series #1 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 8) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						' In round 2, the winner of 1-8 hosts the winner of 4-5. For example, if
						' seeds 8 and 4 advanced, seed 8 is home because it came from the 1-8
						' side.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 5) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						' The survivor of the 4-5 series is always the visitor in this pairing.
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2 conference 1
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 7) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						' The other conference 1 semifinal: the winner of 2-7 hosts the winner of
						' 3-6.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 6) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #1 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 8) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						' Conference 2 repeats the same halves: the 1-8 winner hosts the 4-5
						' winner.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 5) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2 conference 2
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 7) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						' Conference 2's other semifinal: the 2-7 winner hosts the 3-6 winner.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 6) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If


			ElseIf iPlayoffRound = 3 Then

				'conference 1 series
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 8) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 5) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 1) Then
						' Round 3 is the conference final. The survivor from the 1, 8, 4, 5 half
						' of the bracket hosts the survivor from the 2, 7, 3, 6 half.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 7) And (TeamList(j).StillInPlayoffs) Or _
					  (TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
					  (TeamList(j).PlayoffSeed = 6) And (TeamList(j).StillInPlayoffs)) And _
					  (TeamList(j).ConferenceID = 1) Then
						' Any of seeds 2, 7, 3 or 6 that is still in the playoffs becomes the
						' visitor.
						iVisitor = TeamList(j).TeamID
					End If
				Next

				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'conference 2 series
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 8) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 5) And (TeamList(j).StillInPlayoffs)) And _
					(TeamList(j).ConferenceID = 2) Then
						' Conference 2's final uses the same split of seeds into the two halves.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 7) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 6) And (TeamList(j).StillInPlayoffs)) And _
				  (TeamList(j).ConferenceID = 2) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Four wins for either side ends conference 2's final and clears its unplayed
				' games.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

			ElseIf iPlayoffRound = 4 Then

				'finals
				For j = 1 To League.NumTeams

					'top of the bracket
					If ((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 5) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 6) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 7) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 8) And (TeamList(j).StillInPlayoffs)) And _
				  (TeamList(j).ConferenceID = 1) Then
						' Round 4, the finals, is reached only by league 1, the one league whose
						' day windows produce round 4. Any surviving seed from 1 to 8 in
						' conference 1 is home.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf ((TeamList(j).PlayoffSeed = 1) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 2) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 3) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 4) And (TeamList(j).StillInPlayoffs) Or _
					(TeamList(j).PlayoffSeed = 5) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 6) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 7) And (TeamList(j).StillInPlayoffs) Or _
				  (TeamList(j).PlayoffSeed = 8) And (TeamList(j).StillInPlayoffs)) And _
				  (TeamList(j).ConferenceID = 2) Then
						' Conference 2's last remaining team is the visitor.
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Example: home at 4-2 means the series is over, so any remaining finals game with
				' a HomeScore of 0 is deleted.
				If (TeamList(iHome).PlayoffWins = 4) Or (TeamList(iHome).PlayoffLosses = 4) Then

					For i = 299 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 298) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If
			End If


			'yes, you CAN have a 1-1-3 playoff
		ElseIf sPlayoffType = "1-1-3" Then

			'series at the end
			If iPlayoffRound = 3 Then
				' Both are reset to 0 so the scan can tell whether a home team has been found yet;
				' 0 is read as "not found".
				iHome = 0
				iVisitor = 0

				'we need to find the home team first
				For j = 33 To 64
					If TeamList(j).StillInPlayoffs Then
						If iHome = 0 Then
							' The first still-in team found becomes home. Each later one
							' overwrites iVisitor, so with exactly two survivors the one at the
							' lower position hosts.
							iHome = TeamList(j).TeamID
						Else
							iVisitor = TeamList(j).TeamID
						End If
					End If
				Next

				' This series is best of three, so two wins or two losses end it. Example: home at
				' 2-0 means the third game, if still unplayed, is deleted.
				If (TeamList(iHome).PlayoffWins = 2) Or (TeamList(iHome).PlayoffLosses = 2) Then

					' This format cleans entries 306 to 352 and dates after 305, a later window
					' than the seven-game formats use.
					For i = 306 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								' The same two-way pair match and HomeScore test apply as in the
								' other formats.
								If (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If
			End If

			'THIS IS GENERIC!
		ElseIf sPlayoffType = "3-5" Then

			' The team block depends on iLeague. With iLeague 3 the range is 0*8+65 = 65 to 1*8+64
			' = 72, and with iLeague 4 it is 73 to 80, so each league gets eight consecutive
			' positions.
			If iPlayoffRound = 1 Then
				'series #1
				For j = (((iLeague - 3) * 8) + 65) To (((iLeague - 2) * 8) + 64)

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 1) Then
						' Seeds are compared only inside that league's block, so no conference
						' test is needed; seed 1 hosts seed 4.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 4) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Round 1 series here are best of three: two wins or two losses close them.
				If (TeamList(iHome).PlayoffWins = 2) Or (TeamList(iHome).PlayoffLosses = 2) Then

					For i = 306 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								' Cleanup for this format uses entries 306 to 352 and dates after
								' 305, the same window as 1-1-3.
								If (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If

				'series #2
				For j = (((iLeague - 3) * 8) + 65) To (((iLeague - 2) * 8) + 64)

					'top of the bracket
					If (TeamList(j).PlayoffSeed = 2) Then
						' The other first-round pairing in the block is seed 2 hosting seed 3.
						iHome = TeamList(j).TeamID
						'second round of the bracket
					ElseIf (TeamList(j).PlayoffSeed = 3) Then
						iVisitor = TeamList(j).TeamID
					End If
				Next

				' Example: home at 0-2 means seed 3 has won, so any unplayed third game of this
				' pair is deleted.
				If (TeamList(iHome).PlayoffWins = 2) Or (TeamList(iHome).PlayoffLosses = 2) Then

					For i = 306 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								If (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If


			ElseIf iPlayoffRound = 2 Then
				'series #1
				iHome = 0
				' Round 2 has no seed test: the first still-in team in the league's block hosts,
				' and a later survivor becomes the visitor.
				For j = (((iLeague - 3) * 8) + 65) To (((iLeague - 2) * 8) + 64)
					If (TeamList(j).StillInPlayoffs) Then
						If iHome = 0 Then
							iHome = TeamList(j).TeamID
						Else
							iVisitor = TeamList(j).TeamID
						End If
					End If
				Next

				' The round 2 series is best of five, so three wins or three losses end it.
				' Example: home at 3-1 clears any unplayed fifth game.
				If (TeamList(iHome).PlayoffWins = 3) Or (TeamList(iHome).PlayoffLosses = 3) Then

					For i = 306 To 352
						For k = 1 To ScheduleList(i).Count
							If k <= ScheduleList(i).Count Then
								' As in every block, only rows of this exact pair dated after 305
								' with a HomeScore of 0 are removed.
								If (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Home = iHome) And (ScheduleList(i).Item(k).Visitor = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								ElseIf (ScheduleList(i).Item(k).GameDate > 305) And (ScheduleList(i).Item(k).Visitor = iHome) And (ScheduleList(i).Item(k).Home = iVisitor) Then
									If ScheduleList(i).Item(k).HomeScore = 0 Then
										ScheduleList(i).Delete(k)
									End If
								End If
							End If
						Next
					Next
				End If
			End If
		End If
	End Sub
#End Region

End Class
