Imports ElectricUI

Partial Public Class lottery
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Fills the 1000-slot ball pool for the teams at the top of sDraftOrder, writes each of those
    ''' teams' labels with its odds, sets intCurrentPick to the number of teams that got balls, then
    ''' starts the draw. sDraftOrder(i) must hold a key that TeamList.Item accepts for every i from
    ''' 1 to NumTeams. intLottoBall needs indexes up to 1000, sTeamLabel up to 16 and sUpdatedOrder
    ''' up to NumTeams.
    ''' </summary>
    Private Sub SetupPingPongBalls()
        ' The single counter i drives every reset loop and every block fill in this method. Each
        ' For sets i afresh from its own start bound, so no block depends on the value a previous
        ' loop left behind, and reordering blocks inside a row changes nothing but the slots each
        ' team owns.
        Dim i As Integer

        ' Slot value 0 means the ball belongs to no team. Clearing first keeps slots from an
        ' earlier run from surviving when the branch below fills nothing.
        For i = 1 To 1000
            ' Every odds row below covers slots 1 to 1000 end to end, so when a row matches, each
            ' of these zeros is overwritten. A ball left at 0 is never kept by RunLotto: when pick
            ' i is drawn, slot i of intPickPosition is itself still 0, so the duplicate test
            ' matches it and the draw is repeated.
            intLottoBall(i) = 0
        Next i

        ' 32 matches the largest NumTeams that any branch below handles.
        For i = 1 To 32
            ' RunLotto's duplicate test compares each drawn team with every pool slot, including
            ' slots this run has not written yet. A team ID left in any slot from an earlier run
            ' would stop that team from ever being drawn. Zeroing up to index 32, the top index
            ' the constructor gives the array, means the test sees only this run's picks.
            intPickPosition(i) = 0
        Next i

        ' This covers every team, not only the lottery teams, and runs before the type checks, so
        ' sUpdatedOrder is filled even when no odds table matches. CStr stores the value as text,
        ' and with NumTeams = 0 the loop is skipped.
        For i = 1 To League.NumTeams
            ' sUpdatedOrder(i) is paired with rank i, the same index loadShowPick uses for
            ' sDraftOrder and sTeamLabel. loadShowPick compares this text with sDraftOrder(i) as
            ' strings, so both must be written the same way for a rank whose value here names the
            ' same team to show its plain label rather than the "[To ...]" form.
            sUpdatedOrder(i) = CStr(TeamList.Item(sDraftOrder(i)).GetDraftPicks(1))
        Next i

        ' LotteryType picks the odds table (1, 2 or 3) and NumTeams picks the row; only 32, 30,
        ' 29, 27, 25, 23, 22, 16, 12, 10 and 8 teams have a row. For any other type or size no
        ' branch runs: every ball stays 0, no label is written and intCurrentPick keeps whatever
        ' value it held before, yet RunLotto below is still called. Adding a league size means
        ' adding a row to each of the three tables.
        If League.LotteryType = 1 Then
            ' Type 1 with 32 teams puts 16 teams in the lottery. The first three share the top
            ' count of 125 balls each, and the counts then fall: 110, 100, 90, 70, 60, 50, 40, 30,
            ' 25, 20, 15, 10, 5.
            If League.NumTeams = 32 Then
                ' Every row keeps the same rule: the blocks tile slots 1 to 1000 in order, with no
                ' gap and no overlap, and each block starts one past the end of the one before.
                ' Changing one team's count therefore shifts the bounds of every later block in
                ' that row. Here 1 to 125 is 125 balls, or 12.5% of 1000.
                For i = 1 To 125
                    ' intLottoBall is Integer and sDraftOrder is String, so each assignment
                    ' converts the text to a number at run time, and text that is not numeric
                    ' raises an error here. A ball therefore stores the team ID itself, not the
                    ' rank. RunLotto compares that ID with intPickPosition entries and writes it
                    ' into them.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                ' The odds text is typed by hand and is not derived from the loop bounds, so a
                ' change to a block must be repeated here. Format with a "%" pattern multiplies by
                ' 100, so 0.125 shows as "12.5%" and 0.005 as "0.5%". The uppercased team name,
                ' "&nbsp" and the bracketed odds are joined with no other separator.
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' A block's size is its end minus its start plus one: 126 To 250 is 250 - 126 + 1
                ' = 125 balls, equal to the block before it.
                For i = 126 To 250
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' With three equal blocks of 125, the first three teams in sDraftOrder have the
                ' same chance of winning the first draw. Their order in sDraftOrder still matters:
                ' RunLotto hands pool slots that no draw filled to the undrawn pool teams in
                ' sDraftOrder order, so ties among them are settled there, not by the balls.
                For i = 251 To 375
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' 376 to 485 is 110 balls, which is the 0.11 that shows as "11.0%" on the label
                ' two lines down.
                For i = 376 To 485
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.11, "0.0%") & ")"
                ' 486 To 585 is 100 balls, which Format shows as 10.0% on the label that follows.
                For i = 486 To 585
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.1, "0.0%") & ")"
                ' 586 To 675 is 90 balls. Each label states a team's share of all 1000 balls,
                ' which is its chance of winning the first draw only. Once a team is drawn, later
                ' draws that land on its balls are thrown away, so every remaining team's chance
                ' grows for the next pick and no longer matches its label.
                For i = 586 To 675
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.09, "0.0%") & ")"
                ' 676 To 745 is 70 balls. Across this row no slot gets more balls than the slot
                ' before it, so an earlier place in sDraftOrder never carries smaller odds than a
                ' later one.
                For i = 676 To 745
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.07, "0.0%") & ")"
                ' 746 To 805 is 60 balls; it starts one past 745, where the previous block ended.
                For i = 746 To 805
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                ' 806 To 855 is 50 balls, shown as 5.0%.
                For i = 806 To 855
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.05, "0.0%") & ")"
                For i = 856 To 895
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.04, "0.0%") & ")"
                ' 896 To 925 is 30 balls. The next block, 926 To 950, holds 25, whose label reads
                ' 2.5% because "0.0%" keeps one decimal place.
                For i = 896 To 925
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.03, "0.0%") & ")"
                For i = 926 To 950
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.025, "0.0%") & ")"
                For i = 951 To 970
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.02, "0.0%") & ")"
                For i = 971 To 985
                    intLottoBall(i) = sDraftOrder(14)
                Next i
                sTeamLabel(14) = UCase(TeamList.Item(sDraftOrder(14)).GetTeamName) & "&nbsp" & "(" & Format(0.015, "0.0%") & ")"
                ' 986 To 995 is 10 balls, 1.0% on its label.
                For i = 986 To 995
                    intLottoBall(i) = sDraftOrder(15)
                Next i
                sTeamLabel(15) = UCase(TeamList.Item(sDraftOrder(15)).GetTeamName) & "&nbsp" & "(" & Format(0.01, "0.0%") & ")"
                ' 996 To 1000 gives the sixteenth team 5 balls. The block must end at 1000, the
                ' upper bound RunLotto passes to RandomRange. Stopping short would leave zero
                ' balls there, which RunLotto only ever redraws, so the real shares would no
                ' longer match the labels.
                For i = 996 To 1000
                    intLottoBall(i) = sDraftOrder(16)
                Next i
                ' Index 16 is the top index the constructor gives sTeamLabel, so a row giving
                ' balls to more than 16 teams would need a larger array there as well as a wider
                ' label search in loadShowPick.
                sTeamLabel(16) = UCase(TeamList.Item(sDraftOrder(16)).GetTeamName) & "&nbsp" & "(" & Format(0.005, "0.0%") & ")"
                ' intCurrentPick always equals the number of teams given balls in the branch, here
                ' 16. The same holds in every row: 14, 13, 11, 9, 7, 6, 8, 6 and 4.
                intCurrentPick = 16
            ElseIf League.NumTeams = 30 Then
                ' Type 1 with 30 teams puts 14 teams in the lottery: 140 × 3 = 420, then 125, 105,
                ' 90, 75, 60, 45, 30, 20, 15, 10, 5, which reaches 1000.
                For i = 1 To 140
                    ' Three blocks of 140 fill 1 To 420, so 42% of all balls sit on the first
                    ' three slots; Format(0.14, "0.0%") on the label below shows 14.0%.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                For i = 141 To 280
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                For i = 281 To 420
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                ' 421 To 545 is 125 balls, starting one past 420, where the three equal blocks
                ' end.
                For i = 421 To 545
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' 546 To 650 is 105 balls. The label shows 10.5% because the format keeps one
                ' decimal place.
                For i = 546 To 650
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.105, "0.0%") & ")"
                For i = 651 To 740
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.09, "0.0%") & ")"
                For i = 741 To 815
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.075, "0.0%") & ")"
                For i = 816 To 875
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                For i = 876 To 920
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.045, "0.0%") & ")"
                For i = 921 To 950
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.03, "0.0%") & ")"
                For i = 951 To 970
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.02, "0.0%") & ")"
                For i = 971 To 985
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.015, "0.0%") & ")"
                For i = 986 To 995
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.01, "0.0%") & ")"
                ' The fourteenth and last block, 996 To 1000, is 5 balls and closes the row at
                ' 1000 exactly.
                For i = 996 To 1000
                    intLottoBall(i) = sDraftOrder(14)
                Next i
                sTeamLabel(14) = UCase(TeamList.Item(sDraftOrder(14)).GetTeamName) & "&nbsp" & "(" & Format(0.005, "0.0%") & ")"
                ' intCurrentPick must equal the pool size RunLotto uses for the same NumTeams, 14
                ' here. A larger value would start the reveal on a slot RunLotto copied straight
                ' from sDraftOrder, and a smaller one would leave pool picks unrevealed. The first
                ' envelope, pick 14, sits at row 3 and column 1, so top 872 and left 232, and the
                ' places for picks 15 and 16 stay empty.
                intCurrentPick = 14
            ElseIf League.NumTeams = 29 Then
                ' Type 1 with 29 teams puts 13 teams in the lottery. The first four blocks match
                ' the 30-team row, and from slot 5 on the counts differ (110, 90, 75, ...), ending
                ' with 10 balls at 991 to 1000.
                For i = 1 To 140
                    ' RunLotto's 29-team case uses a pool of 13, so the 13 blocks in this row
                    ' cover exactly the teams that can receive a drawn pick; sDraftOrder(14)
                    ' onward gets no balls.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                For i = 141 To 280
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                For i = 281 To 420
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                For i = 421 To 545
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' 546 To 655 is 110 balls, against 105 in the 30-team row. Each later bound
                ' therefore sits 5 higher than its counterpart there, and the 5-ball block that
                ' closes the 30-team row has no counterpart here.
                For i = 546 To 655
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.11, "0.0%") & ")"
                For i = 656 To 745
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.09, "0.0%") & ")"
                For i = 746 To 820
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.075, "0.0%") & ")"
                For i = 821 To 880
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                For i = 881 To 925
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.045, "0.0%") & ")"
                For i = 926 To 955
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.03, "0.0%") & ")"
                For i = 956 To 975
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.02, "0.0%") & ")"
                For i = 976 To 990
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.015, "0.0%") & ")"
                ' 991 To 1000 gives the thirteenth team 10 balls, so the smallest share in this
                ' row is 1.0%, not 0.5%.
                For i = 991 To 1000
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.01, "0.0%") & ")"
                ' loadShowPick reveals the pick at intCurrentPick before stepping down, so it
                ' takes 13 calls, from pick 13 down to pick 1, before one of them returns proceed
                ' "N".
                intCurrentPick = 13
            ElseIf League.NumTeams = 27 Then
                ' Type 1 with 27 teams puts 11 teams in the lottery: 145 × 3 = 435, then 125, 110,
                ' 95, 80, 60, 45, 30, 20.
                For i = 1 To 145
                    ' Three blocks of 145 fill 1 To 435, so each of the first three slots shows
                    ' 14.5%.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.145, "0.0%") & ")"
                For i = 146 To 290
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.145, "0.0%") & ")"
                For i = 291 To 435
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.145, "0.0%") & ")"
                ' 436 To 560 is 125 balls, 12.5% on its label.
                For i = 436 To 560
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 561 To 670
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.11, "0.0%") & ")"
                For i = 671 To 765
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.095, "0.0%") & ")"
                For i = 766 To 845
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.08, "0.0%") & ")"
                For i = 846 To 905
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                For i = 906 To 950
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.045, "0.0%") & ")"
                ' 951 To 980 is 30 balls, and the last block, 981 To 1000, is 20, so this row ends
                ' on a 2.0% share.
                For i = 951 To 980
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.03, "0.0%") & ")"
                ' 981 To 1000 is the eleventh block; no ball in this row holds sDraftOrder(12) or
                ' any later team.
                For i = 981 To 1000
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.02, "0.0%") & ")"
                ' This branch runs only for LotteryType 1, so RunLotto draws four picks from these
                ' 11 pool slots, and the other seven pool slots go to the undrawn teams in
                ' sDraftOrder order.
                intCurrentPick = 11
            ElseIf League.NumTeams = 25 Then
                ' Type 1 with 25 teams puts 9 teams in the lottery: 150 × 3 = 450, then 130, 115,
                ' 100, 85, 70, 50.
                For i = 1 To 150
                    ' Three blocks of 150 fill 1 To 450, so the first three slots hold 45% of the
                    ' balls between them.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.15, "0.0%") & ")"
                For i = 151 To 300
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.15, "0.0%") & ")"
                For i = 301 To 450
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.15, "0.0%") & ")"
                For i = 451 To 580
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.13, "0.0%") & ")"
                For i = 581 To 695
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.115, "0.0%") & ")"
                For i = 696 To 795
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.1, "0.0%") & ")"
                For i = 796 To 880
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.085, "0.0%") & ")"
                For i = 881 To 950
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.07, "0.0%") & ")"
                ' 951 To 1000 is 50 balls, 5.0% on the label.
                For i = 951 To 1000
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.05, "0.0%") & ")"
                ' The first envelope shown is pick 9, at row (9 - 1) \ 4 = 2 and column 0, so top
                ' 672 and left 76 in loadShowPick.
                intCurrentPick = 9
            ElseIf League.NumTeams = 23 Then
                ' Type 1 with 23 teams puts 7 teams in the lottery: 170 × 3 = 510, then 150, 135,
                ' 110, 95.
                For i = 1 To 170
                    ' Three blocks of 170 fill 1 To 510, leaving 490 balls for the other four
                    ' teams.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.17, "0.0%") & ")"
                For i = 171 To 340
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.17, "0.0%") & ")"
                For i = 341 To 510
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.17, "0.0%") & ")"
                For i = 511 To 660
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.15, "0.0%") & ")"
                For i = 661 To 795
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.135, "0.0%") & ")"
                For i = 796 To 905
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.11, "0.0%") & ")"
                ' 906 To 1000 is 95 balls, 9.5% on the label, and ends the row.
                For i = 906 To 1000
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.095, "0.0%") & ")"
                ' Seven reveals follow. With four draws in this type, three of the seven pool
                ' slots go to undrawn teams in sDraftOrder order.
                intCurrentPick = 7
            ElseIf League.NumTeams = 22 Then
                ' Type 1 with 22 teams puts 6 teams in the lottery: 200 × 3 = 600, then 160, 135,
                ' 105.
                For i = 1 To 200
                    ' Three blocks of 200 fill 1 To 600, so each of the first three teams has a
                    ' one-in-five chance of winning the first draw.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.2, "0.0%") & ")"
                For i = 201 To 400
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.2, "0.0%") & ")"
                For i = 401 To 600
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.2, "0.0%") & ")"
                For i = 601 To 760
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 761 To 895
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.135, "0.0%") & ")"
                ' 896 To 1000 is 105 balls, 10.5% on the label.
                For i = 896 To 1000
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.105, "0.0%") & ")"
                ' Six reveals follow, starting at pick 6. Four come from draws and two from
                ' sDraftOrder order.
                intCurrentPick = 6
            ElseIf League.NumTeams = 16 Or League.NumTeams = 12 Then
                ' The 12-team and 16-team leagues share this row, so both put 8 teams into the
                ' lottery. With 12 teams that leaves only slots 9 to 12 outside the pool.
                For i = 1 To 160
                    ' Rows fill balls from sDraftOrder(1) upward without looking at PlayoffSeed.
                    ' SortTeams puts teams with PlayoffSeed 0 first, but if a league has fewer
                    ' such teams than the row has blocks, the first playoff teams in sDraftOrder
                    ' also get balls. With 12 teams that happens whenever fewer than 8 teams have
                    ' PlayoffSeed 0.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 161 To 320
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 321 To 480
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 481 To 620
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.14, "0.0%") & ")"
                For i = 621 To 745
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 746 To 845
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.1, "0.0%") & ")"
                For i = 846 To 930
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.085, "0.0%") & ")"
                ' 931 To 1000 is 70 balls, 7.0% on the label.
                For i = 931 To 1000
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                ' This row writes sTeamLabel 1 to 8 only, and entries 9 to 16 are not touched
                ' here.
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.07, "0.0%") & ")"
                ' This is 8 for both the 12-team and the 16-team league.
                intCurrentPick = 8
            ElseIf League.NumTeams = 10 Then
                ' Type 1 with 10 teams uses the same counts as the 22-team row: 200, 200, 200,
                ' 160, 135, 105.
                For i = 1 To 200
                    ' The 10-team league puts 6 of its 10 teams in the pool, so RunLotto copies
                    ' only picks 7 To 10 straight from sDraftOrder.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.2, "0.0%") & ")"
                For i = 201 To 400
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.2, "0.0%") & ")"
                For i = 401 To 600
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.2, "0.0%") & ")"
                For i = 601 To 760
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 761 To 895
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.135, "0.0%") & ")"
                ' 896 To 1000 closes the row on 105 balls, 10.5%.
                For i = 896 To 1000
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.105, "0.0%") & ")"
                ' Six reveals follow; the last call, at pick 1, returns proceed "N".
                intCurrentPick = 6
            ElseIf League.NumTeams = 8 Then
                ' Type 1 with 8 teams puts 4 teams in the lottery: 260 × 3 = 780, and the fourth
                ' team gets the last 220.
                For i = 1 To 260
                    ' Three blocks of 260 fill 1 To 780, so each of the first three teams shows
                    ' 26.0%.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.26, "0.0%") & ")"
                For i = 261 To 520
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.26, "0.0%") & ")"
                For i = 521 To 780
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.26, "0.0%") & ")"
                ' 781 To 1000 is 220 balls. The pool of 4 equals the four draws type 1 makes, so
                ' RunLotto's fill loop from pick 5 to 4 does not run and every pool slot comes
                ' from a draw. If slot 1 wins the first draw, slot 4 then holds 220 of the 740
                ' balls still counted, about 29.7%, on the second draw.
                For i = 781 To 1000
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.22, "0.0%") & ")"
                ' Four reveals follow, from pick 4 at top 272, left 544, back to pick 1.
                intCurrentPick = 4
            End If
        ElseIf League.LotteryType = 2 Then
            ' In type 2 the first slot alone gets the largest share, and the counts never rise
            ' from one slot to the next. Two neighbours can hold the same count, as slots 11 and
            ' 12 do in the 30-team row.
            If League.NumTeams = 32 Then
                ' Type 2 with 32 teams gives 16 teams balls: 232, 184, 144, 96, 95, 63, 58, 33,
                ' 32, 18, 12, 9, 8, 7, 5, 4, which sums to 1000.
                For i = 1 To 232
                    ' The first block is 232 balls, 23.2% on the label.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.232, "0.0%") & ")"
                For i = 233 To 416
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.184, "0.0%") & ")"
                For i = 417 To 560
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.144, "0.0%") & ")"
                ' 561 To 656 is 96 balls and the next block, 657 To 751, is 95, so slots 4 and 5
                ' differ by a single ball.
                For i = 561 To 656
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.096, "0.0%") & ")"
                For i = 657 To 751
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.095, "0.0%") & ")"
                For i = 752 To 814
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 815 To 872
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.058, "0.0%") & ")"
                For i = 873 To 905
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.033, "0.0%") & ")"
                For i = 906 To 937
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.032, "0.0%") & ")"
                For i = 938 To 955
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.018, "0.0%") & ")"
                For i = 956 To 967
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.012, "0.0%") & ")"
                For i = 968 To 976
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.009, "0.0%") & ")"
                For i = 977 To 984
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.008, "0.0%") & ")"
                For i = 985 To 991
                    intLottoBall(i) = sDraftOrder(14)
                Next i
                sTeamLabel(14) = UCase(TeamList.Item(sDraftOrder(14)).GetTeamName) & "&nbsp" & "(" & Format(0.007, "0.0%") & ")"
                For i = 992 To 996
                    intLottoBall(i) = sDraftOrder(15)
                Next i
                sTeamLabel(15) = UCase(TeamList.Item(sDraftOrder(15)).GetTeamName) & "&nbsp" & "(" & Format(0.005, "0.0%") & ")"
                ' 997 To 1000 is 4 balls, shown as 0.4%, the smallest share in any of the three
                ' tables.
                For i = 997 To 1000
                    intLottoBall(i) = sDraftOrder(16)
                Next i
                sTeamLabel(16) = UCase(TeamList.Item(sDraftOrder(16)).GetTeamName) & "&nbsp" & "(" & Format(0.004, "0.0%") & ")"
                ' Only LotteryType 1 makes RunLotto draw four, so type 2 draws three picks and 13
                ' of these 16 pool slots go to undrawn teams in sDraftOrder order.
                intCurrentPick = 16
            ElseIf League.NumTeams = 30 Then
                ' Type 2 with 30 teams gives 14 teams balls, starting at 233 and 186. Slots 11 and
                ' 12 both get 9 balls (972 to 980 and 981 to 989).
                For i = 1 To 233
                    ' 233 balls for the first slot, one more than the 32-team row gives its first
                    ' slot.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.233, "0.0%") & ")"
                For i = 234 To 419
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.186, "0.0%") & ")"
                For i = 420 To 565
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.146, "0.0%") & ")"
                For i = 566 To 663
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.098, "0.0%") & ")"
                For i = 664 To 760
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.097, "0.0%") & ")"
                For i = 761 To 825
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.065, "0.0%") & ")"
                For i = 826 To 885
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                For i = 886 To 920
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.035, "0.0%") & ")"
                For i = 921 To 954
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.034, "0.0%") & ")"
                For i = 955 To 971
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.017, "0.0%") & ")"
                ' 972 To 980 and 981 To 989 below hold the same count. Between those two teams,
                ' only their sDraftOrder order decides who takes a pool slot that no draw filled.
                For i = 972 To 980
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.009, "0.0%") & ")"
                For i = 981 To 989
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.009, "0.0%") & ")"
                For i = 990 To 995
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.006, "0.0%") & ")"
                ' 996 To 1000, 5 balls, closes the row at 1000.
                For i = 996 To 1000
                    intLottoBall(i) = sDraftOrder(14)
                Next i
                sTeamLabel(14) = UCase(TeamList.Item(sDraftOrder(14)).GetTeamName) & "&nbsp" & "(" & Format(0.005, "0.0%") & ")"
                ' With three draws, 11 of the 14 pool slots here go to undrawn teams in
                ' sDraftOrder order.
                intCurrentPick = 14
            ElseIf League.NumTeams = 29 Then
                ' Type 2 with 29 teams gives 13 teams balls. Slots 1 to 7 match the 30-team row,
                ' and the remaining blocks are re-cut (37, 34, 19, 10, 9, 6) so that they still
                ' end at 1000.
                For i = 1 To 233
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.233, "0.0%") & ")"
                For i = 234 To 419
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.186, "0.0%") & ")"
                For i = 420 To 565
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.146, "0.0%") & ")"
                For i = 566 To 663
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.098, "0.0%") & ")"
                For i = 664 To 760
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.097, "0.0%") & ")"
                For i = 761 To 825
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.065, "0.0%") & ")"
                For i = 826 To 885
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                ' 886 To 922 is 37 balls, 3.7% on the label.
                For i = 886 To 922
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.037, "0.0%") & ")"
                For i = 923 To 956
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.034, "0.0%") & ")"
                For i = 957 To 975
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.019, "0.0%") & ")"
                For i = 976 To 985
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.01, "0.0%") & ")"
                For i = 986 To 994
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.009, "0.0%") & ")"
                ' 995 To 1000 is 6 balls, 0.6%.
                For i = 995 To 1000
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.006, "0.0%") & ")"
                ' Thirteen reveals follow, and the first, pick 13, sits at row 3 and column 0, so
                ' top 872 and left 76.
                intCurrentPick = 13
            ElseIf League.NumTeams = 27 Then
                ' Type 2 with 27 teams gives 11 teams balls, and the blocks end at slot 1000 with
                ' slot 11 holding 990 to 1000.
                For i = 1 To 234
                    ' 234 balls for slot 1, shown as 23.4%.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.234, "0.0%") & ")"
                For i = 235 To 421
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.187, "0.0%") & ")"
                For i = 422 To 568
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.147, "0.0%") & ")"
                For i = 569 To 667
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.099, "0.0%") & ")"
                For i = 668 To 765
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.098, "0.0%") & ")"
                For i = 766 To 832
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.067, "0.0%") & ")"
                For i = 833 To 893
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.061, "0.0%") & ")"
                For i = 894 To 934
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.041, "0.0%") & ")"
                For i = 935 To 969
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.035, "0.0%") & ")"
                For i = 970 To 989
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.02, "0.0%") & ")"
                ' 990 To 1000 is 11 balls, 1.1% on the label.
                For i = 990 To 1000
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.011, "0.0%") & ")"
                ' Eleven reveals follow, starting with pick 11 at row 2 and column 2, so top 672
                ' and left 388.
                intCurrentPick = 11
            ElseIf League.NumTeams = 25 Then
                ' Type 2 with 25 teams gives 9 teams balls, and the first slot gets 250 of the
                ' 1000.
                For i = 1 To 250
                    ' 1 To 250 is 250 balls, a quarter of the whole pool on one slot.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.25, "0.0%") & ")"
                For i = 251 To 435
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.185, "0.0%") & ")"
                For i = 436 To 595
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 596 To 705
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.11, "0.0%") & ")"
                For i = 706 To 800
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.095, "0.0%") & ")"
                For i = 801 To 865
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.065, "0.0%") & ")"
                For i = 866 To 920
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.055, "0.0%") & ")"
                For i = 921 To 965
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.045, "0.0%") & ")"
                ' 966 To 1000 is 35 balls, 3.5% on the label.
                For i = 966 To 1000
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.035, "0.0%") & ")"
                ' Nine reveals follow. With three draws, six of the nine pool slots go to undrawn
                ' teams in sDraftOrder order.
                intCurrentPick = 9
            ElseIf League.NumTeams = 23 Then
                ' Type 2 with 23 teams gives 7 teams balls: 270, 190, 160, 130, 110, 80, 60.
                For i = 1 To 270
                    ' 270 balls for slot 1, 27.0% on the label.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.27, "0.0%") & ")"
                For i = 271 To 460
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.19, "0.0%") & ")"
                For i = 461 To 620
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.16, "0.0%") & ")"
                For i = 621 To 750
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.13, "0.0%") & ")"
                For i = 751 To 860
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.11, "0.0%") & ")"
                For i = 861 To 940
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.08, "0.0%") & ")"
                ' 941 To 1000 is 60 balls, 6.0%.
                For i = 941 To 1000
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                ' Seven reveals follow. The first is pick 7, which loadShowPick places at row 1
                ' and column 2, so top 472 and left 388.
                intCurrentPick = 7
            ElseIf League.NumTeams = 22 Then
                ' Type 2 with 22 teams gives 6 teams balls: 290, 230, 170, 130, 100, 80.
                For i = 1 To 290
                    ' 290 balls for slot 1, 29.0%.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.29, "0.0%") & ")"
                For i = 291 To 520
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.23, "0.0%") & ")"
                For i = 521 To 690
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.17, "0.0%") & ")"
                For i = 691 To 820
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.13, "0.0%") & ")"
                For i = 821 To 920
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.1, "0.0%") & ")"
                ' 921 To 1000 is 80 balls, 8.0% on the label.
                For i = 921 To 1000
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.08, "0.0%") & ")"
                ' Six reveals follow; three of the six pool slots come from draws and three from
                ' sDraftOrder order.
                intCurrentPick = 6

            ElseIf League.NumTeams = 16 Or League.NumTeams = 12 Then
                ' Type 2 with 16 or 12 teams gives 8 teams balls, and the first slot alone takes
                ' 348.
                For i = 1 To 348
                    ' 1 To 348 is 348 balls, 34.8%, the largest first share of the three rows that
                    ' give 8 teams balls.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.348, "0.0%") & ")"
                For i = 349 To 587
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.239, "0.0%") & ")"
                For i = 588 To 745
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.158, "0.0%") & ")"
                For i = 746 To 843
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.098, "0.0%") & ")"
                For i = 844 To 903
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.06, "0.0%") & ")"
                For i = 904 To 941
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.038, "0.0%") & ")"
                For i = 942 To 974
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.033, "0.0%") & ")"
                ' 975 To 1000 is 26 balls, 2.6%.
                For i = 975 To 1000
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.026, "0.0%") & ")"
                ' Eight reveals in both the 12-team and the 16-team league, since RunLotto also
                ' uses a pool of 8 for each.
                intCurrentPick = 8
            ElseIf League.NumTeams = 10 Then
                ' Unlike type 1, type 2 gives the 10-team league its own counts rather than
                ' reusing the 22-team row: 341, 228, 164, 122, 97, 48.
                For i = 1 To 341
                    ' 341 balls for slot 1, 34.1% on the label.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.341, "0.0%") & ")"
                For i = 342 To 569
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.228, "0.0%") & ")"
                For i = 570 To 733
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.164, "0.0%") & ")"
                For i = 734 To 855
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.122, "0.0%") & ")"
                For i = 856 To 952
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.097, "0.0%") & ")"
                ' 953 To 1000 is 48 balls, 4.8%. No ball in this row holds sDraftOrder(7 To 10).
                For i = 953 To 1000
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.048, "0.0%") & ")"
                ' Six reveals follow; three pool slots come from draws and three from sDraftOrder
                ' order.
                intCurrentPick = 6
            ElseIf League.NumTeams = 8 Then
                ' Type 2 with 8 teams gives 4 teams balls: 412 + 281 + 189 + 118 = 1000.
                For i = 1 To 412
                    ' 412 balls, 41.2%, the largest single share in any row of the three tables.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.412, "0.0%") & ")"
                For i = 413 To 693
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.281, "0.0%") & ")"
                For i = 694 To 882
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.189, "0.0%") & ")"
                ' 883 To 1000 is 118 balls, 11.8%. If slot 1 wins the first draw, later hits on
                ' its 412 balls are thrown away, so slot 4 then has 118 of the other 588, about
                ' 20.1%, on the second draw.
                For i = 883 To 1000
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.118, "0.0%") & ")"
                ' Three draws fill three of these four pool slots, and RunLotto gives the fourth
                ' to the one undrawn team; loadShowPick then makes four reveals.
                intCurrentPick = 4
            End If
        ElseIf League.LotteryType = 3 Then
            ' Type 3 splits the 1000 balls as evenly as the whole numbers allow, and the earliest
            ' slots take the remainder. With 16 teams, 1000 / 16 = 62.5, so slots 1 to 8 get 63
            ' balls (504) and slots 9 to 16 get 62 (496).
            If League.NumTeams = 32 Then
                ' 63 balls per slot. Format(0.063, "0.0%") shows 6.3%, while the exact even split,
                ' 62.5, lies between the two counts used. Format follows the current culture, so
                ' the decimal mark on the label may not be a point.
                For i = 1 To 63
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 64 To 126
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 127 To 189
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 190 To 252
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 253 To 315
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 316 To 378
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                For i = 379 To 441
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                ' 442 To 504 ends the eighth 63-ball block at 8 × 63 = 504.
                For i = 442 To 504
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.063, "0.0%") & ")"
                ' 505 To 566 is the first 62-ball block, and the eight blocks of 62 fill the
                ' remaining 496.
                For i = 505 To 566
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                For i = 567 To 628
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                For i = 629 To 690
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                For i = 691 To 752
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                For i = 753 To 814
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                For i = 815 To 876
                    intLottoBall(i) = sDraftOrder(14)
                Next i
                sTeamLabel(14) = UCase(TeamList.Item(sDraftOrder(14)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                For i = 877 To 938
                    intLottoBall(i) = sDraftOrder(15)
                Next i
                sTeamLabel(15) = UCase(TeamList.Item(sDraftOrder(15)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                ' 939 To 1000 is the last 62 balls, 6.2% on the label.
                For i = 939 To 1000
                    intLottoBall(i) = sDraftOrder(16)
                Next i
                sTeamLabel(16) = UCase(TeamList.Item(sDraftOrder(16)).GetTeamName) & "&nbsp" & "(" & Format(0.062, "0.0%") & ")"
                ' Sixteen reveals follow, starting with pick 16 at top 872, left 544. With three
                ' draws, 13 pool slots are taken in sDraftOrder order.
                intCurrentPick = 16
            ElseIf League.NumTeams = 30 Then
                ' Type 3 with 30 teams: 14 × 71 = 994 leaves 6 over, so slots 1 to 6 get 72 balls
                ' and slots 7 to 14 get 71.
                For i = 1 To 72
                    ' 72 balls per slot for the first six slots; 6 × 72 = 432.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.072, "0.0%") & ")"
                For i = 73 To 144
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.072, "0.0%") & ")"
                For i = 145 To 216
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.072, "0.0%") & ")"
                For i = 217 To 288
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.072, "0.0%") & ")"
                For i = 289 To 360
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.072, "0.0%") & ")"
                For i = 361 To 432
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.072, "0.0%") & ")"
                ' 433 To 503 starts the 71-ball blocks, one past 432.
                For i = 433 To 503
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                For i = 504 To 574
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                For i = 575 To 645
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                For i = 646 To 716
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                For i = 717 To 787
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                For i = 788 To 858
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                For i = 859 To 929
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                ' 930 To 1000 is 71 balls and ends the row.
                For i = 930 To 1000
                    intLottoBall(i) = sDraftOrder(14)
                Next i
                sTeamLabel(14) = UCase(TeamList.Item(sDraftOrder(14)).GetTeamName) & "&nbsp" & "(" & Format(0.071, "0.0%") & ")"
                ' With near-equal shares, only the three draws are left to chance; the other
                ' eleven pool slots fall to sDraftOrder order.
                intCurrentPick = 14
            ElseIf League.NumTeams = 29 Then
                ' Type 3 with 29 teams: 13 × 76 = 988 leaves 12 over, so slots 1 to 12 get 77
                ' balls and only slot 13 gets 76.
                For i = 1 To 77
                    ' 77 balls per slot for slots 1 to 12, so those blocks end at 12 × 77 = 924.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 78 To 154
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 155 To 231
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 232 To 308
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 309 To 385
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 386 To 462
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 463 To 539
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 540 To 616
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 617 To 693
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 694 To 770
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 771 To 847
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                For i = 848 To 924
                    intLottoBall(i) = sDraftOrder(12)
                Next i
                sTeamLabel(12) = UCase(TeamList.Item(sDraftOrder(12)).GetTeamName) & "&nbsp" & "(" & Format(0.077, "0.0%") & ")"
                ' 925 To 1000 is the one 76-ball block, 7.6% on its label.
                For i = 925 To 1000
                    intLottoBall(i) = sDraftOrder(13)
                Next i
                sTeamLabel(13) = UCase(TeamList.Item(sDraftOrder(13)).GetTeamName) & "&nbsp" & "(" & Format(0.076, "0.0%") & ")"
                ' Thirteen reveals follow; ten of the thirteen pool slots go to undrawn teams in
                ' sDraftOrder order.
                intCurrentPick = 13
            ElseIf League.NumTeams = 27 Then
                ' Type 3 with 27 teams: 11 × 90 = 990 leaves 10 over, so slots 1 to 10 get 91
                ' balls and slot 11 gets 90.
                For i = 1 To 91
                    ' 91 balls per slot for slots 1 to 10, ending at 910.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 92 To 182
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 183 To 273
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 274 To 364
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 365 To 455
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 456 To 546
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 547 To 637
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 638 To 728
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 729 To 819
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                For i = 820 To 910
                    intLottoBall(i) = sDraftOrder(10)
                Next i
                sTeamLabel(10) = UCase(TeamList.Item(sDraftOrder(10)).GetTeamName) & "&nbsp" & "(" & Format(0.091, "0.0%") & ")"
                ' 911 To 1000 is 90 balls, 9.0%.
                For i = 911 To 1000
                    intLottoBall(i) = sDraftOrder(11)
                Next i
                sTeamLabel(11) = UCase(TeamList.Item(sDraftOrder(11)).GetTeamName) & "&nbsp" & "(" & Format(0.09, "0.0%") & ")"
                ' Eleven reveals follow; eight pool slots follow sDraftOrder order.
                intCurrentPick = 11
            ElseIf League.NumTeams = 25 Then
                ' Type 3 with 25 teams: 9 × 111 = 999 leaves 1 over, so only slot 1 gets 112
                ' balls.
                For i = 1 To 112
                    ' Only slot 1 gets 112 balls, 11.2% on the label.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.112, "0.0%") & ")"
                ' 113 To 223 starts the 111-ball blocks; 112 + 8 × 111 = 1000.
                For i = 113 To 223
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 224 To 334
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 335 To 445
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 446 To 556
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 557 To 667
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 668 To 778
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 779 To 889
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                For i = 890 To 1000
                    intLottoBall(i) = sDraftOrder(9)
                Next i
                sTeamLabel(9) = UCase(TeamList.Item(sDraftOrder(9)).GetTeamName) & "&nbsp" & "(" & Format(0.111, "0.0%") & ")"
                ' Nine reveals follow, the last call returning proceed "N" once pick 1 is shown.
                intCurrentPick = 9
            ElseIf League.NumTeams = 23 Then
                ' Type 3 with 23 teams: 7 × 142 = 994 leaves 6 over, so slots 1 to 6 get 143 balls
                ' and slot 7 gets 142.
                For i = 1 To 143
                    ' 143 balls for slots 1 to 6, so those blocks end at 6 × 143 = 858.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.143, "0.0%") & ")"
                For i = 144 To 286
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.143, "0.0%") & ")"
                For i = 287 To 429
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.143, "0.0%") & ")"
                For i = 430 To 572
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.143, "0.0%") & ")"
                For i = 573 To 715
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.143, "0.0%") & ")"
                For i = 716 To 858
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.143, "0.0%") & ")"
                ' 859 To 1000 is 142 balls, 14.2%.
                For i = 859 To 1000
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.142, "0.0%") & ")"
                ' Seven reveals follow, the first at pick 7.
                intCurrentPick = 7
            ElseIf League.NumTeams = 22 Then
                ' Type 3 with 22 teams: 6 × 166 = 996 leaves 4 over, so slots 1 to 4 get 167 balls
                ' and slots 5 and 6 get 166.
                For i = 1 To 167
                    ' 167 balls for slots 1 to 4, so those blocks end at 4 × 167 = 668.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 168 To 334
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 335 To 501
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 502 To 668
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                ' 669 To 834 is the first 166-ball block.
                For i = 669 To 834
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.166, "0.0%") & ")"
                For i = 835 To 1000
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.166, "0.0%") & ")"
                ' Six reveals follow; three pool slots come from draws and three from sDraftOrder
                ' order.
                intCurrentPick = 6
            ElseIf League.NumTeams = 16 Or League.NumTeams = 12 Then
                ' Type 3 with 16 or 12 teams: 8 teams divide 1000 exactly, so each gets 125 balls.
                For i = 1 To 125
                    ' 125 balls per slot, 12.5% on each label.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 126 To 250
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 251 To 375
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 376 To 500
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 501 To 625
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 626 To 750
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                For i = 751 To 875
                    intLottoBall(i) = sDraftOrder(7)
                Next i
                sTeamLabel(7) = UCase(TeamList.Item(sDraftOrder(7)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' 876 To 1000 is the eighth block of 125.
                For i = 876 To 1000
                    intLottoBall(i) = sDraftOrder(8)
                Next i
                sTeamLabel(8) = UCase(TeamList.Item(sDraftOrder(8)).GetTeamName) & "&nbsp" & "(" & Format(0.125, "0.0%") & ")"
                ' Eight reveals follow for both league sizes that share this row.
                intCurrentPick = 8
            ElseIf League.NumTeams = 10 Then
                ' Type 3 with 10 teams uses the same split as the 22-team row: four slots of 167
                ' and two of 166.
                For i = 1 To 167
                    ' Six of the ten teams get balls here, so no ball holds sDraftOrder(7 To 10).
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 168 To 334
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 335 To 501
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 502 To 668
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.167, "0.0%") & ")"
                For i = 669 To 834
                    intLottoBall(i) = sDraftOrder(5)
                Next i
                sTeamLabel(5) = UCase(TeamList.Item(sDraftOrder(5)).GetTeamName) & "&nbsp" & "(" & Format(0.166, "0.0%") & ")"
                ' 835 To 1000 is the last 166-ball block.
                For i = 835 To 1000
                    intLottoBall(i) = sDraftOrder(6)
                Next i
                sTeamLabel(6) = UCase(TeamList.Item(sDraftOrder(6)).GetTeamName) & "&nbsp" & "(" & Format(0.166, "0.0%") & ")"
                ' Six reveals follow, the first at pick 6.
                intCurrentPick = 6
            ElseIf League.NumTeams = 8 Then
                ' Type 3 with 8 teams: 4 teams divide 1000 exactly, so each gets 250 balls.
                For i = 1 To 250
                    ' 250 balls per slot, 25.0%. After slot 1 wins the first draw, each of the
                    ' other three has 250 of the 750 balls still counted, one in three, on the
                    ' second draw.
                    intLottoBall(i) = sDraftOrder(1)
                Next i
                sTeamLabel(1) = UCase(TeamList.Item(sDraftOrder(1)).GetTeamName) & "&nbsp" & "(" & Format(0.25, "0.0%") & ")"
                For i = 251 To 500
                    intLottoBall(i) = sDraftOrder(2)
                Next i
                sTeamLabel(2) = UCase(TeamList.Item(sDraftOrder(2)).GetTeamName) & "&nbsp" & "(" & Format(0.25, "0.0%") & ")"
                For i = 501 To 750
                    intLottoBall(i) = sDraftOrder(3)
                Next i
                sTeamLabel(3) = UCase(TeamList.Item(sDraftOrder(3)).GetTeamName) & "&nbsp" & "(" & Format(0.25, "0.0%") & ")"
                ' 751 To 1000 is the last 250.
                For i = 751 To 1000
                    intLottoBall(i) = sDraftOrder(4)
                Next i
                sTeamLabel(4) = UCase(TeamList.Item(sDraftOrder(4)).GetTeamName) & "&nbsp" & "(" & Format(0.25, "0.0%") & ")"

                ' Four reveals follow, from pick 4 back to pick 1. The three draws fix three pool
                ' slots, and the fourth goes to the remaining team.
                intCurrentPick = 4

            End If
        End If


        ' RunLotto runs only after the pool, the labels and intCurrentPick are all set. It also
        ' runs when no branch matched, and then it sees an all-zero pool and an unchanged
        ' intCurrentPick.
        RunLotto()
    End Sub
End Class
