' Folds the latest box-score totals into per-lineup records for both teams. Each call first sums
' team totals, taking on-court players' figures from mInGameStats and bench players' figures from
' mStats. For most play types it then finds the stored five-man combination matching the current
' on-court five, or appends a new one. It adds to that combination the change in clock, score and
' team stats since the previous call, measured against snapshots in mWorking and in each mTeam
' entry that this method overwrites, so each call credits only what happened since the one before.
Imports System.Data.SQLite
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Stats"



    ''' <summary>
    ''' Team 0 is paired with ScoreHome and team 1 with ScoreAway throughout, so each team's
    ''' own-score and opponent-score columns come from opposite fields.
    ''' </summary>
    Private Sub UpdateLineupStats()
        ' Per-lineup match flags for team 0 (clc) and team 1 (cla), indexed 1 to 500 like the
        ' LineupCombo slots: "?" not yet checked, "Y" every on-court player checked so far is in
        ' that stored lineup, "N" at least one is not.
        Dim clc(500) As String
        Dim cla(500) As String
        Dim cl As Integer
        ' Index of the first empty lineup slot; it stays 501 when all 500 slots are used, which
        ' later blocks adding a new lineup.
        Dim cln As Integer = 501
        Dim clna As Integer = 501
        ' Team totals for this call: first index is the team (0 or 1), second the stat: 1
        ' offensive rebounds, 2 turnovers, 3 FGA, 4 FGM, 5 FTA, 6 FTM, 7 3PA, 8 3PM, 9 defensive
        ' rebounds; column 0 is unused.
        Dim tmp(1, 9) As Integer
        'Check Lineups
        If mWorking.LastTime < mWorking.QSeconds Then mWorking.LastTime = mWorking.QSeconds

        ' A roster player is counted from mInGameStats once for every court slot holding his
        ' PlayerID, and from mStats only when no court slot holds it.
        For t = 0 To 1
            For p = 1 To 12
                Dim plinga As Boolean = False
                For l = 1 To 5
                    If mPlayers(t, p).PlayerID = mInGame(t, l).PlayerID Then
                        plinga = True
                        tmp(t, 1) += mInGameStats(t, l).ORebs
                        tmp(t, 2) += mInGameStats(t, l).Turnovers
                        tmp(t, 3) += mInGameStats(t, l).FGA
                        tmp(t, 4) += mInGameStats(t, l).FGM
                        tmp(t, 5) += mInGameStats(t, l).FTA
                        tmp(t, 6) += mInGameStats(t, l).FTM
                        tmp(t, 7) += mInGameStats(t, l).FGA3
                        tmp(t, 8) += mInGameStats(t, l).FGM3
                        tmp(t, 9) += mInGameStats(t, l).DRebs
                    End If
                Next l
                ' Bench players contribute their accumulated mStats line instead.
                If plinga = False Then
                    tmp(t, 1) += mStats(t, p).ORebs
                    tmp(t, 2) += mStats(t, p).Turnovers
                    tmp(t, 3) += mStats(t, p).FGA
                    tmp(t, 4) += mStats(t, p).FGM
                    tmp(t, 5) += mStats(t, p).FTA
                    tmp(t, 6) += mStats(t, p).FTM
                    tmp(t, 7) += mStats(t, p).FGA3
                    tmp(t, 8) += mStats(t, p).FGM3
                    tmp(t, 9) += mStats(t, p).DRebs
                End If

            Next p
        Next t

        ' Lineup tracking is skipped for play types 0, 5 and 6; then the score and clock snapshots
        ' are not advanced, but the team stat snapshots at the end still are.
        If GamePlayType <> 0 And Not GamePlayType = 5 And Not GamePlayType = 6 Then
            ' Reset every flag to unchecked so matches from an earlier call do not carry over.
            For li = 1 To 500
                clc(li) = "?"
                cla(li) = "?"
            Next
            'Get a new combo
            For li = 1 To 500 'TM1
                ' Slots are filled in order from 1, so the first slot whose first player ID is 0
                ' ends the used list; setting li to 500 makes Next step past the bound and stop.
                ' Example: slots 1-3 used and slot 4 empty gives cln = 4, so matching scans 1 to
                ' 3.
                If mTeam(0).LineupCombo(1, li) = 0 Then
                    cln = li
                    li = 500
                End If
            Next
            'Find a match with starting ones
            For li = 1 To cln - 1

                For p = 1 To 5
                    ' A lineup marked "N" is not checked again, so it ends as "Y" only if all five
                    ' current players appear among its five IDs, in any order.
                    If clc(li) = "?" Or clc(li) = "Y" Then
                        Dim nln As Boolean = False
                        For l = 1 To 5
                            If mInGame(0, p).PlayerID = mTeam(0).LineupCombo(l, li) Then nln = True
                        Next l
                        If nln Then
                            clc(li) = "Y"
                        Else
                            clc(li) = "N"

                        End If
                    End If
                Next p

            Next
            Dim lnc As Boolean = False 'Lineup Change
            Dim llf As Integer = 0
            ' If several stored lineups match, llf ends at the highest matching index.
            For li = 1 To cln - 1
                If clc(li) = "Y" Then
                    lnc = True
                    llf = li
                End If
            Next
            ' No match and a free slot: store the current five as a new lineup. With no match and
            ' cln = 501, nothing is recorded for this stretch.
            If lnc = False And cln <= 500 Then
                'Add New Lineup
                For l = 1 To 5
                    mTeam(0).LineupCombo(l, cln) = mInGame(0, l).PlayerID
                Next l
                ' Column 1 is set, not added, to 1 as a used marker; columns 2 to 22 are running
                ' sums.
                mTeam(0).LineupStat(1, cln) = 1
                ' Elapsed time since the last call: the saved clock minus the current one, e.g.
                ' LastTime 600 and QSeconds 540 add 60. The check at the top lifts LastTime to
                ' QSeconds when the clock is higher, so this is never negative.
                mTeam(0).LineupStat(2, cln) += mWorking.LastTime - mWorking.QSeconds
                ' Columns 3 and 4 are points scored by this team and by the opponent since the
                ' last score snapshot.
                mTeam(0).LineupStat(3, cln) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(0).LineupStat(4, cln) += mWorking.ScoreAway - mWorking.LastAway
                ' Columns 5-12 and 21 take this team's stat changes since the previous call, e.g.
                ' team FGA 30 now and LastTmFGA 27 adds 3.
                mTeam(0).LineupStat(5, cln) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(0).LineupStat(6, cln) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(0).LineupStat(7, cln) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(0).LineupStat(8, cln) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(0).LineupStat(9, cln) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(0).LineupStat(10, cln) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(0).LineupStat(11, cln) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(0).LineupStat(12, cln) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(0).LineupStat(21, cln) += tmp(0, 9) - mTeam(0).LastTmDrb
                'Opp
                mTeam(0).LineupStat(13, cln) += tmp(1, 1) - mTeam(1).LastTmOrb
                ' Columns 13 to 20 and 22 receive the opponent's deltas, computed from team 1's
                ' totals and snapshots.
                mTeam(0).LineupStat(14, cln) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(0).LineupStat(15, cln) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(0).LineupStat(16, cln) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(0).LineupStat(17, cln) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(0).LineupStat(18, cln) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(0).LineupStat(19, cln) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(0).LineupStat(20, cln) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(0).LineupStat(22, cln) += tmp(1, 9) - mTeam(1).LastTmDrb
            ElseIf lnc Then
                ' Existing match: the same sums go into slot llf, and its stored player IDs are
                ' left as they are.
                mTeam(0).LineupStat(1, llf) = 1
                mTeam(0).LineupStat(2, llf) += mWorking.LastTime - mWorking.QSeconds
                mTeam(0).LineupStat(3, llf) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(0).LineupStat(4, llf) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(0).LineupStat(5, llf) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(0).LineupStat(6, llf) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(0).LineupStat(7, llf) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(0).LineupStat(8, llf) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(0).LineupStat(9, llf) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(0).LineupStat(10, llf) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(0).LineupStat(11, llf) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(0).LineupStat(12, llf) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(0).LineupStat(21, llf) += tmp(0, 9) - mTeam(0).LastTmDrb
                'Opp
                mTeam(0).LineupStat(13, llf) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(0).LineupStat(14, llf) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(0).LineupStat(15, llf) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(0).LineupStat(16, llf) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(0).LineupStat(17, llf) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(0).LineupStat(18, llf) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(0).LineupStat(19, llf) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(0).LineupStat(20, llf) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(0).LineupStat(22, llf) += tmp(1, 9) - mTeam(1).LastTmDrb
            End If

            ' Same search and match for team 1, using cla and clna so team 0's results are not
            ' reused.
            For li = 1 To 500 'TM1
                If mTeam(1).LineupCombo(1, li) = 0 Then
                    clna = li
                    li = 500
                End If
            Next
            'Find a match with starting ones
            For li = 1 To clna - 1

                For p = 1 To 5
                    If cla(li) = "?" Or cla(li) = "Y" Then
                        Dim nln As Boolean = False
                        For l = 1 To 5
                            If mInGame(1, p).PlayerID = mTeam(1).LineupCombo(l, li) Then nln = True
                        Next l
                        If nln Then
                            cla(li) = "Y"
                        Else
                            cla(li) = "N"

                        End If
                    End If
                Next p

            Next
            lnc = False 'Lineup Change
            llf = 0
            For li = 1 To clna - 1
                If cla(li) = "Y" Then
                    lnc = True
                    llf = li
                End If
            Next
            If lnc = False And clna <= 500 Then
                'Add New Lineup
                For l = 1 To 5
                    mTeam(1).LineupCombo(l, clna) = mInGame(1, l).PlayerID
                Next l
                mTeam(1).LineupStat(1, clna) = 1
                mTeam(1).LineupStat(2, clna) += mWorking.LastTime - mWorking.QSeconds
                ' For team 1, own score is ScoreAway and opponent score ScoreHome, the reverse of
                ' team 0.
                mTeam(1).LineupStat(3, clna) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(1).LineupStat(4, clna) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(1).LineupStat(5, clna) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(1).LineupStat(6, clna) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(1).LineupStat(7, clna) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(1).LineupStat(8, clna) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(1).LineupStat(9, clna) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(1).LineupStat(10, clna) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(1).LineupStat(11, clna) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(1).LineupStat(12, clna) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(1).LineupStat(21, clna) += tmp(1, 9) - mTeam(1).LastTmDrb
                'Opp
                mTeam(1).LineupStat(13, clna) += tmp(0, 1) - mTeam(0).LastTmOrb
                ' Opponent columns here come from team 0's totals and snapshots.
                mTeam(1).LineupStat(14, clna) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(1).LineupStat(15, clna) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(1).LineupStat(16, clna) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(1).LineupStat(17, clna) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(1).LineupStat(18, clna) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(1).LineupStat(19, clna) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(1).LineupStat(20, clna) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(1).LineupStat(22, clna) += tmp(0, 9) - mTeam(0).LastTmDrb
            ElseIf lnc Then
                ' Existing match for team 1: accumulate into slot llf without rewriting its player
                ' IDs.
                mTeam(1).LineupStat(1, llf) = 1
                mTeam(1).LineupStat(2, llf) += mWorking.LastTime - mWorking.QSeconds
                mTeam(1).LineupStat(3, llf) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(1).LineupStat(4, llf) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(1).LineupStat(5, llf) += tmp(1, 1) - mTeam(1).LastTmOrb
                mTeam(1).LineupStat(6, llf) += tmp(1, 2) - mTeam(1).LastTmTo
                mTeam(1).LineupStat(7, llf) += tmp(1, 3) - mTeam(1).LastTmFGA
                mTeam(1).LineupStat(8, llf) += tmp(1, 4) - mTeam(1).LastTmFGM
                mTeam(1).LineupStat(9, llf) += tmp(1, 5) - mTeam(1).LastTmFTA
                mTeam(1).LineupStat(10, llf) += tmp(1, 6) - mTeam(1).LastTmFTM
                mTeam(1).LineupStat(11, llf) += tmp(1, 7) - mTeam(1).LastTm3PA
                mTeam(1).LineupStat(12, llf) += tmp(1, 8) - mTeam(1).LastTm3PM
                mTeam(1).LineupStat(21, llf) += tmp(1, 9) - mTeam(1).LastTmDrb
                'Opp
                mTeam(1).LineupStat(13, llf) += tmp(0, 1) - mTeam(0).LastTmOrb
                mTeam(1).LineupStat(14, llf) += tmp(0, 2) - mTeam(0).LastTmTo
                mTeam(1).LineupStat(15, llf) += tmp(0, 3) - mTeam(0).LastTmFGA
                mTeam(1).LineupStat(16, llf) += tmp(0, 4) - mTeam(0).LastTmFGM
                mTeam(1).LineupStat(17, llf) += tmp(0, 5) - mTeam(0).LastTmFTA
                mTeam(1).LineupStat(18, llf) += tmp(0, 6) - mTeam(0).LastTmFTM
                mTeam(1).LineupStat(19, llf) += tmp(0, 7) - mTeam(0).LastTm3PA
                mTeam(1).LineupStat(20, llf) += tmp(0, 8) - mTeam(0).LastTm3PM
                mTeam(1).LineupStat(22, llf) += tmp(0, 9) - mTeam(0).LastTmDrb
            End If

            ' Score and clock snapshots move only after both teams have used them; moving them
            ' between the two teams would give team 1 zero score and time deltas.
            mWorking.LastHome = mWorking.ScoreHome
            mWorking.LastAway = mWorking.ScoreAway
            mWorking.LastTime = mWorking.QSeconds
        End If

        ' Team stat snapshots are saved after both teams' deltas are taken, and also for play
        ' types that skip lineup tracking, so the next call's deltas start from this call's
        ' totals.
        For t = 0 To 1
            mTeam(t).LastTmOrb = tmp(t, 1)
            mTeam(t).LastTmTo = tmp(t, 2)
            mTeam(t).LastTmFGA = tmp(t, 3)
            mTeam(t).LastTmFGM = tmp(t, 4)
            mTeam(t).LastTmFTA = tmp(t, 5)
            mTeam(t).LastTmFTM = tmp(t, 6)
            mTeam(t).LastTm3PA = tmp(t, 7)
            mTeam(t).LastTm3PM = tmp(t, 8)
            mTeam(t).LastTmDrb = tmp(t, 9)
        Next
    End Sub
#End Region

End Class
