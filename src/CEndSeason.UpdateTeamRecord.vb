' Finds where a new team or league record value ranks among slots 1 to 30 of a record list, writes
' the holder's details into slot 0 of that list, then passes the rank to CascadeRecords. sMain
' ("team" or "league") and sType ("season" or "career") pick one of four lists. In league mode the
' team stored with the record is worked out again from the player.
Option Strict Off
Option Explicit On
Partial Public Class CEndSeason
    ''' <summary>
    ''' All arguments are ByRef. The league branches assign iTeam, so the caller's variable then
    ''' holds the team credited with the record. dValue is only read.
    ''' </summary>
    Private Sub UpdateTeamRecord(ByRef sRecord As String, ByRef lPid As Integer, ByRef iTeam As Integer, ByRef dValue As Double, ByRef sType As String, ByRef sMain As String)
        'sType can be "season" or "career"
        Dim iSite As Integer
        Dim i As Integer
        Dim v As Integer
        Dim lID As Integer
        Dim iOrg As Integer ' original or affil

        ' v stays 0 when no slot is beaten. Slot 0 is still filled in that case, but nothing
        ' cascades.
        v = 0
        ' iOrg is set only for league calls. For team calls it stays 0 and is never read.
        If sMain = "league" Then
            iOrg = iTeam
        End If

        ' lID keeps the incoming key, so the league lists are still found after iTeam is
        ' overwritten below.
        lID = iTeam 'ID for team or league
        Dim dTempValue As Double
        dTempValue = dValue
        If sMain = "team" Then


            If sType = "season" Then
                v = 0
                ' Takes the first of slots 1 to 30 whose stored value is strictly lower, so ranks
                ' assume the slots are sorted high to low. For example, with slots 50, 40, 30, a
                ' value of 35 gives v = 3. A value of 40 ties slot 2, so it also gives 3.
                For i = 1 To 30
                    If TeamSeasonRecordList(CStr(iTeam))(i).GetRecordValue(sRecord) < dTempValue Then
                        v = i
                        Exit For
                    End If
                Next i

                ' Home and opponent are both stored as 0, through iSite and the reset loop counter
                ' i.
                iSite = 0
                i = 0
                With PlayerList(CStr(lPid))
                    TeamSeasonRecordList(CStr(iTeam))(0).SetRecordFirstName(sRecord, .GetFirstName)
                    TeamSeasonRecordList(CStr(iTeam))(0).SetRecordLastName(sRecord, .GetLastName)
                    TeamSeasonRecordList(CStr(iTeam))(0).SetRecordHome(sRecord, iSite)
                    TeamSeasonRecordList(CStr(iTeam))(0).SetRecordOpp(sRecord, i)
                    TeamSeasonRecordList(CStr(iTeam))(0).SetRecordTeam(sRecord, iTeam)
                    TeamSeasonRecordList(CStr(iTeam))(0).SetRecordValue(sRecord, dValue)
                End With

                ' The year stamped on the record is the current League.SeasonID.
                TeamSeasonRecordList(CStr(iTeam))(0).SetRecordYear(sRecord, League.SeasonID)

                ' Slot 0 is written even when v is 0. Only the cascade depends on a rank being
                ' found.
                If v > 0 Then
                    TeamSeasonRecordList(CStr(iTeam)).CascadeRecords(sRecord, v)
                End If

            ElseIf sType = "career" Then

                ' Same rank scan as the season branch, run against the team's career list.
                v = 0
                For i = 1 To 30
                    If TeamCareerRecordList(CStr(iTeam))(i).GetRecordValue(sRecord) < dTempValue Then
                        v = i
                        Exit For
                    End If
                Next i

                i = 0
                iSite = 0
                With PlayerList(CStr(lPid))
                    TeamCareerRecordList(CStr(iTeam))(0).SetRecordFirstName(sRecord, .GetFirstName)
                    TeamCareerRecordList(CStr(iTeam))(0).SetRecordLastName(sRecord, .GetLastName)
                    TeamCareerRecordList(CStr(iTeam))(0).SetRecordHome(sRecord, iSite)
                    TeamCareerRecordList(CStr(iTeam))(0).SetRecordOpp(sRecord, i)
                    TeamCareerRecordList(CStr(iTeam))(0).SetRecordTeam(sRecord, iTeam)
                    TeamCareerRecordList(CStr(iTeam))(0).SetRecordValue(sRecord, dValue)
                End With

                TeamCareerRecordList(CStr(iTeam))(0).SetRecordYear(sRecord, League.SeasonID)

                If v > 0 Then
                    TeamCareerRecordList(CStr(iTeam)).CascadeRecords(sRecord, v)
                End If

            End If


        ElseIf sMain = "league" Then

            If sType = "season" Then
                v = 0
                For i = 1 To 30
                    ' Same first-lower-slot scan, keyed by lID rather than iTeam.
                    If LeagueSeasonRecordList(CStr(lID))(i).GetRecordValue(sRecord) < dTempValue Then
                        v = i
                        Exit For
                    End If
                Next i

                'For record book, we only want ONE team to hold a league record.
                If iOrg = 2 Then
                    ' When the league key is 2, an inactive player on a team numbered 32 or below
                    ' is credited to that team's AffilID rather than the team itself. Both
                    ' conditions are checked, since And does not short-circuit.
                    If PlayerList(lPid).TeamID <= 32 And PlayerList(lPid).Inactive Then
                        iTeam = TeamList(PlayerList(lPid).TeamID).AffilID
                    Else
                        iTeam = PlayerList(lPid).TeamID
                    End If
                Else
                    ' For any other league key, the player's current TeamID is used.
                    iTeam = PlayerList(lPid).TeamID
                End If

                iSite = 0
                i = 0
                With PlayerList(CStr(lPid))
                    LeagueSeasonRecordList(CStr(lID))(0).SetRecordFirstName(sRecord, .GetFirstName)
                    LeagueSeasonRecordList(CStr(lID))(0).SetRecordLastName(sRecord, .GetLastName)
                    LeagueSeasonRecordList(CStr(lID))(0).SetRecordHome(sRecord, iSite)
                    LeagueSeasonRecordList(CStr(lID))(0).SetRecordOpp(sRecord, i)
                    ' iTeam is now the recomputed team, while lID still selects the list.
                    LeagueSeasonRecordList(CStr(lID))(0).SetRecordTeam(sRecord, iTeam)
                    LeagueSeasonRecordList(CStr(lID))(0).SetRecordValue(sRecord, dValue)
                End With

                LeagueSeasonRecordList(CStr(lID))(0).SetRecordYear(sRecord, League.SeasonID)

                If v > 0 Then
                    LeagueSeasonRecordList(CStr(lID)).CascadeRecords(sRecord, v)
                End If

            ElseIf sType = "career" Then


                v = 0
                For i = 1 To 30
                    If LeagueCareerRecordList(CStr(lID))(i).GetRecordValue(sRecord) < dTempValue Then
                        v = i
                        Exit For
                    End If
                Next i


                ' The team is chosen the same way as in the league season branch.
                If iOrg = 2 Then
                    If PlayerList(lPid).TeamID <= 32 And PlayerList(lPid).Inactive Then
                        iTeam = TeamList(PlayerList(lPid).TeamID).AffilID
                    Else
                        iTeam = PlayerList(lPid).TeamID
                    End If
                Else
                    iTeam = PlayerList(lPid).TeamID
                End If

                ' As above, home and opponent are stored as 0.
                i = 0
                iSite = 0
                With PlayerList(CStr(lPid))
                    LeagueCareerRecordList(CStr(lID))(0).SetRecordFirstName(sRecord, .GetFirstName)
                    LeagueCareerRecordList(CStr(lID))(0).SetRecordLastName(sRecord, .GetLastName)
                    LeagueCareerRecordList(CStr(lID))(0).SetRecordHome(sRecord, iSite)
                    LeagueCareerRecordList(CStr(lID))(0).SetRecordOpp(sRecord, i)
                    LeagueCareerRecordList(CStr(lID))(0).SetRecordTeam(sRecord, iTeam)
                    LeagueCareerRecordList(CStr(lID))(0).SetRecordValue(sRecord, dValue)
                End With

                LeagueCareerRecordList(CStr(lID))(0).SetRecordYear(sRecord, League.SeasonID)

                ' As in the other branches, the cascade receives the rank found by the scan.
                If v > 0 Then
                    LeagueCareerRecordList(CStr(lID)).CascadeRecords(sRecord, v)
                End If


            End If

        End If

    End Sub

End Class
