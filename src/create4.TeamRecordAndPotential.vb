' Keeps ranked record tables, sets potential ratings for young players and moves the page to
' league loading. UpdateTeamRecord finds where a new value ranks among slots 1 to 30 of a team or
' league record list. It then writes the entry into slot 0 and passes the rank to CascadeRecords.
' RandomizePotential reads each young player's current ratings (index 1) and writes raised
' potential ratings (index 2), capped at 100. loadLeague sets four shared database references to
' Nothing before navigating, so code that runs afterwards finds them Nothing until something
' assigns them again.
Partial Public Class create4
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Chooses one of four lists by sMain ("team" or "league") and sType ("season" or "career");
    ''' any other string leaves every list unchanged. The ByRef arguments are only read, never
    ''' reassigned.
    ''' </summary>
    Private Sub UpdateTeamRecord(ByRef sRecord As String, ByRef sFirst As String, ByRef sLast As String, ByRef iSeason As Integer, ByRef iTeam As Integer, ByRef dValue As Double, ByRef sType As String, ByRef sMain As String)
        Dim i As Integer
        Dim iIndex As Integer
        Dim iHome As Integer
        Dim iOpp As Integer
        Dim dTempValue As Double = dValue
        ' League tables are always read from list item 1, while iTeam is still stored as the
        ' record's team, so league records keep the team that set them.
        Dim iTempIndex As Integer = 1

        Dim j As Integer
        If sMain = "team" Then
            If sType = "season" Then
                iIndex = 0
                ' Finds the first slot whose value is strictly below the new one. For example,
                ' with slot 1 = 40, slot 2 = 35 and a new value of 38, iIndex becomes 2. A new
                ' value of 35 passes slot 2, because a tie does not displace it. If no slot is
                ' lower, iIndex stays 0. Each list must reach index 30.
                For j = 1 To 30
                    If CDbl(TeamSeasonRecordList.Item(iTeam)(j).GetRecordValue(sRecord)) < CDbl(dTempValue) Then
                        iIndex = j
                        Exit For
                    End If
                Next j

                ' Home and opponent are stored as 0 for every record written here.
                iHome = 0
                iOpp = 0

                ' Slot 0 takes the new entry even when iIndex is 0, so it always holds the latest
                ' candidate whether or not it ranked.
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordFirstName(sRecord, sFirst)
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordLastName(sRecord, sLast)
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordHome(sRecord, iHome)
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordOpp(sRecord, iOpp)
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordTeam(sRecord, iTeam)
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordValue(sRecord, CDbl(dValue))
                TeamSeasonRecordList.Item(iTeam).Item(0).SetRecordYear(sRecord, iSeason)

                ' CascadeRecords is only called when the new value beat an existing slot, and it
                ' receives that slot's position.
                If iIndex > 0 Then
                    TeamSeasonRecordList.Item(iTeam).CascadeRecords(sRecord, iIndex)
                End If

            ElseIf sType = "career" Then
                ' Same ranking and staging as the season branch, applied to the team's career
                ' list.
                iIndex = 0
                For j = 1 To 30
                    If CDbl(TeamCareerRecordList.Item(iTeam)(j).GetRecordValue(sRecord)) < CDbl(dTempValue) Then
                        iIndex = j
                        Exit For
                    End If
                Next j

                iOpp = 0
                iHome = 0

                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordFirstName(sRecord, sFirst)
                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordLastName(sRecord, sLast)
                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordHome(sRecord, iHome)
                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordOpp(sRecord, iOpp)
                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordTeam(sRecord, iTeam)
                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordValue(sRecord, CDbl(dValue))
                TeamCareerRecordList.Item(iTeam).Item(0).SetRecordYear(sRecord, iSeason)

                If iIndex > 0 Then
                    TeamCareerRecordList.Item(iTeam).CascadeRecords(sRecord, iIndex)
                End If
            End If
        ElseIf sMain = "league" Then
            If sType = "season" Then
                ' Same steps as the team season branch, but on league list item 1.
                iIndex = 0
                For j = 1 To 30
                    If CDbl(LeagueSeasonRecordList.Item(iTempIndex)(j).GetRecordValue(sRecord)) < CDbl(dTempValue) Then
                        iIndex = j
                        Exit For
                    End If
                Next j

                iHome = 0
                iOpp = 0

                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordFirstName(sRecord, sFirst)
                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordLastName(sRecord, sLast)
                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordHome(sRecord, iHome)
                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordOpp(sRecord, iOpp)
                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordTeam(sRecord, iTeam)
                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordValue(sRecord, CDbl(dValue))
                LeagueSeasonRecordList.Item(iTempIndex).Item(0).SetRecordYear(sRecord, iSeason)

                If iIndex > 0 Then
                    LeagueSeasonRecordList.Item(iTempIndex).CascadeRecords(sRecord, iIndex)
                End If
            ElseIf sType = "career" Then
                ' Same steps on the league career list, also at item 1.
                iIndex = 0
                For j = 1 To 30
                    If CDbl(LeagueCareerRecordList.Item(iTempIndex)(j).GetRecordValue(sRecord)) < CDbl(dTempValue) Then
                        iIndex = j
                        Exit For
                    End If
                Next j

                iOpp = 0
                iHome = 0

                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordFirstName(sRecord, sFirst)
                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordLastName(sRecord, sLast)
                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordHome(sRecord, iHome)
                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordOpp(sRecord, iOpp)
                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordTeam(sRecord, iTeam)
                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordValue(sRecord, CDbl(dValue))
                LeagueCareerRecordList.Item(iTempIndex).Item(0).SetRecordYear(sRecord, iSeason)

                If iIndex > 0 Then
                    LeagueCareerRecordList.Item(iTempIndex).CascadeRecords(sRecord, iIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only players aged 25 or younger get new potential values. Older players keep whatever index
    ''' 2 already holds.
    ''' </summary>
    Private Sub RandomizePotential()
        Dim i As Integer
        Dim iMod As Double

        Dim iMax As Integer
        Dim iMin As Integer
        Dim iNum As Integer

        ' PlayerList is walked from 1 to Count, so it is treated as 1-based.
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .Age <= 25 Then
                    ' Each shooting potential is the current value plus a small random integer
                    ' from RandomRange(0, 2), not a percentage increase.
                    iMod = RandomRange(0, 2)
                    .SetFG_RA(CInt(.GetFG_RA(1) + iMod), 2)
                    iMod = RandomRange(0, 2)
                    .SetFG_ITP(CInt(.GetFG_ITP(1) + iMod), 2)
                    iMod = RandomRange(0, 2)
                    .SetFG_MID(CInt(.GetFG_MID(1) + iMod), 2)
                    iMod = RandomRange(0, 2)
                    .SetFG_ATB(CInt(.GetFG_ATB(1) + iMod), 2)
                    iMod = RandomRange(0, 2)
                    .SetFG_COR(CInt(.GetFG_COR(1) + iMod), 2)
                    iMod = RandomRange(0, 2)
                    .SetFT(CInt(.GetFT(1) + iMod), 2)

                    ' Experience sets the percentage band for the core ratings, and lower
                    ' experience gets a higher band. Experience 0 normally uses 20 to 30,
                    ' experience 4 uses 5 to 10.
                    If .GetExperience(1) = 0 Then
                        iNum = ModGlobals.RandomRange(1, 100)

                        ' A roll of 10 or less from 1 to 100 widens the band on both sides, giving
                        ' a rarer chance of a smaller or larger jump.
                        If iNum <= 10 Then
                            iMin = 15
                            iMax = 35
                        Else
                            iMin = 20
                            iMax = 30
                        End If
                    ElseIf .GetExperience(1) = 1 Then
                        iNum = ModGlobals.RandomRange(1, 100)

                        If iNum <= 10 Then
                            iMin = 10
                            iMax = 30
                        Else
                            iMin = 15
                            iMax = 25
                        End If
                    ElseIf .GetExperience(1) = 2 Then
                        iNum = ModGlobals.RandomRange(1, 100)

                        If iNum <= 10 Then
                            iMin = 5
                            iMax = 25
                        Else
                            iMin = 10
                            iMax = 20
                        End If
                    ElseIf .GetExperience(1) = 3 Then
                        iNum = ModGlobals.RandomRange(1, 100)

                        If iNum <= 10 Then
                            iMin = 5
                            iMax = 20
                        Else
                            iMin = 10
                            iMax = 15
                        End If
                    ElseIf .GetExperience(1) = 4 Then
                        iNum = ModGlobals.RandomRange(1, 100)

                        If iNum <= 10 Then
                            iMin = 5
                            iMax = 15
                        Else
                            iMin = 5
                            iMax = 10
                        End If
                    Else
                        ' Experience outside 0 to 4 gives iMin and iMax both 0, so the core
                        ' ratings are requested with a zero percentage.
                        iMin = 0
                        iMax = 0
                    End If

                    ' The roll becomes a multiplier, and Int drops the fraction. For example, a
                    ' roll of 25 gives 1.25, so a scoring of 62 becomes Int(77.5) = 77.
                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetScoring(CInt(Int(.GetScoring(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetPassing(CInt(Int(.GetPassing(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetHandling(CInt(Int(.GetHandling(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetOReb(CInt(Int(.GetOReb(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetDReb(CInt(Int(.GetDReb(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetSteal(CInt(Int(.GetSteal(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(iMin, iMax) / 100) + 1
                    .SetBlock(CInt(Int(.GetBlock(1) * iMod)), 2)

                    ' Defender, draw foul and discipline use fixed bands that do not depend on
                    ' experience.
                    iMod = (ModGlobals.RandomRange(5, 10) / 100) + 1
                    .SetDefender(CInt(Int(.GetDefender(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(5, 15) / 100) + 1
                    .SetDrawFoul(CInt(Int(.GetDrawFoul(1) * iMod)), 2)

                    iMod = (ModGlobals.RandomRange(0, 5) / 100) + 1
                    .SetDiscipline(CInt(Int(.GetDiscipline(1) * iMod)), 2)

                    ' Every potential value is capped at 100 only after all of them are computed.
                    ' No lower bound is applied.
                    If .GetScoring(2) > 100 Then .SetScoring(100, 2)
                    If .GetPassing(2) > 100 Then .SetPassing(100, 2)
                    If .GetHandling(2) > 100 Then .SetHandling(100, 2)
                    If .GetOReb(2) > 100 Then .SetOReb(100, 2)
                    If .GetDReb(2) > 100 Then .SetDReb(100, 2)
                    If .GetBlock(2) > 100 Then .SetBlock(100, 2)
                    If .GetSteal(2) > 100 Then .SetSteal(100, 2)
                    If .GetDefender(2) > 100 Then .SetDefender(100, 2)
                    If .GetDrawFoul(2) > 100 Then .SetDrawFoul(100, 2)
                    If .GetDiscipline(2) > 100 Then .SetDiscipline(100, 2)
                    If .GetFG_RA(2) > 100 Then .SetFG_RA(100, 2)
                    If .GetFG_ITP(2) > 100 Then .SetFG_ITP(100, 2)
                    If .GetFG_MID(2) > 100 Then .SetFG_MID(100, 2)
                    If .GetFG_ATB(2) > 100 Then .SetFG_ATB(100, 2)
                    If .GetFG_COR(2) > 100 Then .SetFG_COR(100, 2)
                    If .GetFT(2) > 100 Then .SetFT(100, 2)
                End If
            End With
        Next i
    End Sub


    ''' <summary>
    ''' Sets the four global database references to Nothing and then sends the UI to the
    ''' league-loading page. It always returns Nothing.
    ''' </summary>
    Function loadLeague(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        ' All four references are cleared before navigation, so code that runs after this sees
        ' them as Nothing until they are assigned again.
        g_gameDB = Nothing
        g_commishDB = Nothing
        g_miscDB = Nothing
        g_ownerDB = Nothing

        webui.GoToPage("loadleague.html", True)
        Return Nothing
    End Function


End Class
