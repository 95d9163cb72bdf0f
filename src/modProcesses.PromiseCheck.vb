' Lowers the attitude of each signed player whose contract promise, chosen by ContractPitch, is
' not being kept. It loops over PlayerList and reads each player's team from TeamList. It measures
' teammates with CalcCredits, checks friendships with CheckDestinyFriends and reads game
' statistics from CurrentStatsList. A daily call runs the regular-season checks, and any other
' call runs only the playoff check. A broken promise always removes a fixed fraction of AttitudeO,
' rounded down by Int.
Option Strict Off
Option Explicit On

Imports QlmLicenseLib
Partial Module modProcesses
    Public Sub PromiseCheck(ByVal bDailyCheck As Boolean)
        ' ***************************************************************
        ' * Checks if a player is keeping his promises (or not)
        ' ***************************************************************
        Dim i As Integer
        Dim a As Integer
        ' bDoIt marks a broken promise for the current player. tmpAttitude holds the amount to
        ' subtract and is read only when bDoIt is True.
        Dim bDoIt As Boolean
        Dim lCash As Integer
        Dim ads As Integer
        Dim tmpAttitude As Integer

        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                ' Only players on a team numbered 1 to 32 with a nonzero ContractPitch are
                ' examined; all others keep their AttitudeO unchanged.
                If .TeamID > 0 And .TeamID <= 32 Then
                    If .ContractPitch > 0 Then
                        ' A True argument runs the regular-season checks below; False skips them
                        ' and runs only the playoff check in the Else branch.
                        If bDailyCheck Then
                            ' PROMISES BASED ON REGULAR SEASON MATCHES
                            ' **********************************************
                            ' * Promised to be the highest-paid on the team
                            ' **********************************************
                            If RandomRange(1, 100) <= 5 Then
                                ' This is reached only when RandomRange(1, 100) returns 5 or less,
                                ' so a player is judged on about one daily call in twenty rather
                                ' than on every call.
                                bDoIt = False

                                If .ContractPitch = 1 Then
                                    lCash = CalcCredits(.PlayerID)

                                    ' A single teammate with more credits than the player is
                                    ' enough to break the promise, and the player's own entry is
                                    ' skipped. Example: an AttitudeO of 80 loses Int(80 * 0.3) =
                                    ' 24 and drops to 56.
                                    For a = 1 To TeamList.Item(.TeamID).NumPlayers
                                        If TeamList.Item(.TeamID).GetCurrentPlayers(a) <> .PlayerID Then
                                            If CalcCredits(TeamList.Item(.TeamID).GetCurrentPlayers(a)) > lCash Then
                                                bDoIt = True
                                                tmpAttitude = Int(.AttitudeO * 0.3)
                                            End If
                                        End If
                                    Next

                                    ' ****************************************
                                    ' * Promised to be a core player on team
                                    ' ****************************************
                                ElseIf .ContractPitch = 2 Then
                                    ads = 0

                                    For a = 1 To TeamList.Item(.TeamID).NumPlayers
                                        ' The count includes the player himself, so the promise
                                        ' fails when fewer than three roster members reach 1950
                                        ' credits.
                                        If CalcCredits(TeamList.Item(.TeamID).GetCurrentPlayers(a)) >= 1950 Then
                                            ads = ads + 1
                                        End If
                                    Next a

                                    If ads < 3 Then
                                        bDoIt = True
                                        tmpAttitude = Int(.AttitudeO * 0.25)
                                    End If

                                    ' *********************************************
                                    ' * Promised a bench role on the team?
                                    ' * (nothing to do here, just sit back and watch)
                                    ' *********************************************
                                ElseIf .ContractPitch = 3 Then
                                    ' Do nothing

                                    ' *********************************************
                                    ' * Promised to be a starter on the team?
                                    ' *********************************************
                                ElseIf .ContractPitch = 4 Then
                                    ' Only uninjured players with at least 5 games played are
                                    ' judged, which keeps injuries and very early season samples
                                    ' from causing a penalty. Below 30 minutes per game the player
                                    ' loses 10 percent.
                                    If .InjuryID = 0 And CurrentStatsList.Item(.PlayerID).G >= 5 Then
                                        If CurrentStatsList.Item(.PlayerID).MPG < 30 Then
                                            bDoIt = True
                                            tmpAttitude = Int(.AttitudeO * 0.1)
                                        End If
                                    End If

                                    ' ********************************************
                                    ' * Promised to be with a team with more friends
                                    ' ********************************************
                                ElseIf .ContractPitch = 5 Then
                                    ads = 0

                                    ' Friends are found by comparing the player's Destiny with
                                    ' each teammate's through CheckDestinyFriends, excluding the
                                    ' player himself. Fewer than two friends costs 20 percent.
                                    For a = 1 To TeamList.Item(.TeamID).NumPlayers
                                        If TeamList.Item(.TeamID).GetCurrentPlayers(a) <> .PlayerID Then
                                            If CheckDestinyFriends(.Destiny, PlayerList.Item(TeamList.Item(.TeamID).GetCurrentPlayers(a)).Destiny) = True Then
                                                ads = ads + 1
                                            End If
                                        End If
                                    Next a

                                    If ads < 2 Then
                                        bDoIt = True
                                        tmpAttitude = Int(.AttitudeO * 0.2)
                                    End If

                                    ' ********************************************
                                    ' * Promised his team will be a title contender?
                                    ' ********************************************
                                ElseIf .ContractPitch = 6 Then
                                    ads = 0

                                    ' This works like the core-player check, with the player
                                    ' included in the count, but uses a 1600-credit threshold and
                                    ' fails below two such players.
                                    For a = 1 To TeamList.Item(.TeamID).NumPlayers
                                        If CalcCredits(TeamList.Item(.TeamID).GetCurrentPlayers(a)) >= 1600 Then
                                            ads = ads + 1
                                        End If
                                    Next

                                    If ads < 2 Then
                                        bDoIt = True
                                        tmpAttitude = Int(.AttitudeO * 0.15)
                                    End If

                                End If

                                ' Int rounds down, so a low attitude may lose nothing: an
                                ' AttitudeO of 3 at 30 percent gives Int(0.9) = 0.
                                If bDoIt = True Then .AttitudeO = .AttitudeO - tmpAttitude

                            End If

                        Else
                            ' PROMISES BASED ON PLAYOFF MATCHES
                            bDoIt = False

                            ' *********************************************
                            ' * Promised to be with a contender (in this case one of the top 8 teams)
                            ' *********************************************
                            If .ContractPitch = 3 AndAlso TeamList.Item(.TeamID).StillInPlayoffs = False Then
                                ' On the non-daily path only pitch 3 is judged, and it has no
                                ' random gate. Once the team is out of the playoffs, the player
                                ' loses three quarters of AttitudeO, so 40 drops by Int(30) to 10.
                                bDoIt = True
                                tmpAttitude = Int(.AttitudeO * 0.75)

                            End If

                            ' This subtraction runs on every non-daily call while the condition
                            ' holds, so repeated calls keep shrinking AttitudeO toward zero.
                            If bDoIt = True Then .AttitudeO = .AttitudeO - tmpAttitude

                        End If


                    End If

                End If
            End With

        Next i

    End Sub
End Module
