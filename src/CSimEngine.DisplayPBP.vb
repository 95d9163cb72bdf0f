Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Math
Imports System.Data.SqlClient
Imports ElectricUI
Imports ElectricUI.Controls
Imports ElectricUI.ModUI
Partial Public Class CSimEngine


    ''' <summary>
    ''' Adds one line of commentary for the given situation to sGamePBP. Each line starts with
    ''' "&lt;br&gt;", so the text is treated as HTML. An unrecognised situation appends nothing.
    ''' Situation is only read, so passing it ByRef leaves the caller's value unchanged. Besides
    ''' text, the FB branches set mWorking.BallPosition and PassStop may change mWorking.ShotClock.
    ''' </summary>
    Private Sub DisplayPBP(ByRef Situation As String)

        ' myRoll is the only local state. It is drawn once below, and several branches overwrite
        ' it before choosing text. DriveNormal redraws, Made3 redraws on its leftover value, Made2
        ' replaces it on the fast-break path, and the four FB situations remap it by dunk rating.
        ' Because it is a local, nothing carries over between calls.
        Dim myRoll As Integer

        ' The number of lines differs by situation. Four situations are written for rolls up to
        ' 20, drives for rolls up to 10, and all others for rolls up to 5. A situation given more
        ' lines must also be added to the matching range here, or its extra lines are never
        ' reached. One roll is drawn even for situations that ignore it, such as the TeamReb
        ' cases.
        If Situation = "Made2" Or Situation = "Made3" Or Situation = "Missed" Or Situation = "PassNormal" Then
            ' The 1 to 20 range feeds the long tables. Made3, Missed and Made2 away from position
            ' 16 have nineteen numbered lines plus a fallback. PassNormal has fifteen numbered
            ' lines and sends everything past 15 to the roll 1 text. Made2 at position 16 draws
            ' again on every path and ignores this value.
            myRoll = RandomRange(1, 20)
        ElseIf Situation = "DriveNormal" Then
            ' Drives start from 1 to 10 so that the first nine lines stay common. The DriveNormal
            ' branch treats a 10 as a cue to draw again rather than as a line of its own, and that
            ' is how its rarer lines at 10 to 14 are reached.
            myRoll = RandomRange(1, 10)
        Else
            ' Every remaining situation has at most five lines, with the fifth in an Else, so any
            ' value outside 1 to 4 lands on the last line. The FB situations also draw here, then
            ' remap the value by dunk rating before it selects a line.
            myRoll = RandomRange(1, 5)
        End If

        ' The situations form one If chain tested in order, so a call appends from at most one
        ' branch. sGamePBP is never cleared in this method, and each call adds to whatever it
        ' already holds. Every branch reads team and roster arrays through mWorking's current
        ' indexes, so those indexes must be set before the call.
        If Situation = "JumpBall" Then


            ' Roster slot 5 of each team is named as the jumper and slot 1 as the receiver of the
            ' tip. Possession must already be set to the team that won the tip.
            If myRoll = 1 Then
                ' Possession is the first index of mInGame and also the index into mTeam, so both
                ' arrays must use the same team numbering. Roll 1 reads LastName for the jumper
                ' and for the receiver, and names the team by CityName.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).LastName & " tips the ball back to " & mInGame(mWorking.Possession, 1).LastName & " for " & mTeam(mWorking.Possession).CityName
            ElseIf myRoll = 2 Then
                ' The rolls alternate between PlayerName and LastName, so both fields need a value
                ' for every roster slot the text can name.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " wins the jump for " & mTeam(mWorking.Possession).CityName
            ElseIf myRoll = 3 Then
                ' Roll 3 names only the winning team, so this line reads no roster data.
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " wins the jump ball"
            ElseIf myRoll = 4 Then
                ' mWorking.Defenders is the team that lost the tip, and its slot 5 player is named
                ' as the other jumper.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " outjumps " & mInGame(mWorking.Defenders, 5).PlayerName & " to win the tip off"
            Else
                ' Roll 5, and any value the first four tests miss, takes this line. It also names
                ' only the team.
                sGamePBP = sGamePBP & "<br>The ball goes up...and " & mTeam(mWorking.Possession).CityName & " gets control of the ball"
            End If
        ElseIf Situation = "Inbound" Then
            ' Inbound text never names the player throwing the ball in. Only the receiver at
            ' PlayerWithBall is named, or the team on roll 3, so PotentialAssistBy is not read on
            ' this path.
            If myRoll = 1 Then
                ' mWorking.PlayerWithBall must already point at the player receiving the inbound.
                sGamePBP = sGamePBP & "<br>The ball is inbounded to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets the inbounds pass"
            ElseIf myRoll = 3 Then
                ' Roll 3 is the only Inbound line with no player name. It reads CityName of the
                ' team with possession.
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " inbounds the ball"
            ElseIf myRoll = 4 Then
                ' Roll 4 uses LastName, while rolls 1, 2 and 5 use PlayerName for the same
                ' receiver.
                sGamePBP = sGamePBP & "<br>The ball is passed in to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes the inbounds pass"
            End If
        ElseIf Situation = "BallUp" Then
            ' BallUp names the ball handler on every roll and changes no state. PlayerWithBall
            ' must index a player on the team in mWorking.Possession. The text does not move the
            ' ball or touch BallPosition, so any position update is left to the caller.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball over half court"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dribbles the ball over half court"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it across the timeline"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dribbles it up to the top of the key"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances the ball past midcourt"
            End If
        ElseIf Situation = "Outlet" Then
            If myRoll = 1 Then
                ' PlayerWithBall must already be the receiver, and PotentialAssistBy the passer.
                ' Call this after the ball has moved.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 4 Then
                ' Roll 4 names the receiver first, but the roles are the same: PlayerWithBall
                ' receives and PotentialAssistBy passes.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the outlet pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            Else
                ' Roll 5 uses LastName for both players, while the other rolls mix PlayerName and
                ' LastName.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            End If
        ElseIf Situation = "PressPass" Then
            If myRoll = 1 Then
                ' This follows the same order as Outlet, where PotentialAssistBy passed and
                ' PlayerWithBall received.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 3 Then
                ' Roll 3 prints exactly the same text as Outlet roll 3. The other PressPass lines
                ' differ from Outlet only by dropping the word outlet.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            Else
                ' As in Outlet, roll 5 uses last names for both the passer and the receiver.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            End If
        ElseIf Situation = "DribbleStolen" Then
            ' intDefender is not declared in this method. Before the call it must hold the
            ' stealing player's roster slot on the Defenders team.
            If myRoll = 1 Then
                ' mWorking.Possession must still be the team losing the ball, and Defenders the
                ' team that takes it. Call this before possession changes, or the names swap
                ' sides.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " rips the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "!"
            ElseIf myRoll = 2 Then
                ' Roll 2 names only the stealer, so it is the one DribbleStolen line that does not
                ' read PlayerWithBall.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steals the dribble!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " makes a great defensive play and takes the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            ElseIf myRoll = 4 Then
                ' Roll 4 names the player who lost the ball first, but it still names the stealer
                ' at intDefender.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has the ball stripped by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            End If
        ElseIf Situation = "PassStolen" Then
            If myRoll = 1 Then
                ' At this point PotentialAssistBy is the passer whose pass was taken, and
                ' intDefender is the player who took it.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "!"
            ElseIf myRoll = 2 Then
                ' Rolls 2 and 5 name only the interceptor, so PotentialAssistBy is read only on
                ' rolls 1, 3 and 4.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " intercepts the pass!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steps in and picks off the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "!"
            ElseIf myRoll = 4 Then
                ' Roll 4 uses LastName for both players and puts the passer first.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass was stolen by " & mInGame(mWorking.Defenders, intDefender).LastName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " picks off the bad pass!"
            End If
        ElseIf Situation = "TenSeconds" Then
            ' Rolls 1 and 5 give the same text, so that line is twice as likely as the others.
            ' Roll 4 announces a backcourt violation instead.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>The referee calls an eight second violation!"
            ElseIf myRoll = 2 Then
                ' Roll 2 credits the Defenders team and roll 3 blames the team with possession.
                ' Both team indexes must therefore still hold their pre-turnover roles when this
                ' is called. No player is named on any roll.
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Defenders).CityName & " forces an eight second violation!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " is whistled for an eight second violation!"
            ElseIf myRoll = 4 Then
                ' The violation wording is chosen by the roll alone. This branch reads no clock
                ' value and changes no state.
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " is whistled for a backcourt violation!"
            Else
                sGamePBP = sGamePBP & "<br>The referee calls an eight second violation!"
            End If
        ElseIf Situation = "BadPass" Then
            If myRoll = 1 Then
                ' In these lines PlayerWithBall is the intended receiver, even though the pass
                ' never reached him.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't handle the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " throws a terrible pass over the head of " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf myRoll = 3 Then
                ' Roll 3 names only the passer and roll 5 names nobody, so PlayerWithBall is read
                ' only on rolls 1, 2 and 4.
                sGamePBP = sGamePBP & "<br>Whoa! That was a horrible pass out of bounds by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " sails out of bounds"
            Else
                sGamePBP = sGamePBP & "<br>That pass is in the seats, folks!"
            End If
        ElseIf Situation = "BadDribble" Then
            ' All five BadDribble lines describe traveling by the ball handler. No stat, foul or
            ' possession value changes here, so the turnover itself is the caller's to record.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for traveling!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>Traveling violation called on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " has been called for traveling!"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " took too many steps there!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " traveled!"
            End If
        ElseIf Situation = "BadShotDribble" Then
            If myRoll = 1 Then
                ' The shot is described as taken and then waved off. No score is changed here, so
                ' any scoring outcome is up to the caller.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot...but there's a whistle. The ref says he traveled!"
            ElseIf myRoll = 2 Then
                ' Roll 2 describes the pivot foot instead of using the word travel, but it still
                ' names the handler.
                sGamePBP = sGamePBP & "<br>The ref blows the whistle. He says " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " moved his pivot foot!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot goes up...but its not going to count - traveling has been called!"
            ElseIf myRoll = 4 Then
                ' Roll 4 describes the shot going in before it is waved off, while roll 1
                ' describes a miss. The wording is therefore not tied to any shot result, and only
                ' the roll decides it.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts one in....NO! The ref is waiving off the basket and calling a travel."
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a traveling violation!"
            End If
        ElseIf Situation = "Foul" Then
            ' Every Foul line appends two br-separated pieces in one call. The first is the
            ' whistle, and the second is the running count for the defender at intDefender on the
            ' Defenders team.
            If myRoll = 1 Then
                ' The count is read from mInGameStats as stored, so the foul must be added to the
                ' defender's total before this call.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            Else
                ' CStr prints the stored count as plain digits with no ordinal, so a count of 3
                ' reads "That is foul number 3 on him".
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            End If
        ElseIf Situation = "OffFoul" Then
            If myRoll = 1 Then
                ' Offensive fouls count against the ball handler in the team with possession.
                ' Possession must not yet have changed when this is called.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for the offensive foul! <br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            ElseIf myRoll = 2 Then
                ' This line names the defender who drew the charge, but the foul count shown is
                ' still the ball handler's.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " draws the charge! <br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf myRoll = 3 Then
                ' Rolls 3 and 5 call it a charge, and rolls 1 and 4 call it an offensive foul. All
                ' five print the same stored count for the ball handler.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is whistled for the charge! <br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " commits the offensive foul! <br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            Else
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge! <br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            End If
        ElseIf Situation = "Injury" Then
            ' Every roll yields the same line, but a random number is still drawn for this
            ' situation.
            If myRoll = 1 Then
                ' No player is named and no roster index is read on this path. The injured player
                ' and any substitution are left entirely to the caller.
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            Else
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            End If
        ElseIf Situation = "PassNormal" Then
            ' PassNormal mixes lines that only show the handler looking to pass with lines that
            ' name a receiver. Rolls 1 to 4, 11, 14 and 16 and up name only the handler.
            ' mPossession.PassTarget is read on rolls 5 to 10, 12, 13 and 15.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " surveys the defense"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fires off a pass"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks for an open man"
            ElseIf myRoll = 5 Then
                ' The passing lines from roll 5 upward read the receiver from
                ' mPossession.PassTarget, not from mWorking. That index must already refer to a
                ' player on the team with the ball.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " swings it over to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf myRoll = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " kicks it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf myRoll = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " looking to send it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf myRoll = 8 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " over to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            ElseIf myRoll = 9 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf myRoll = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " delivers a pass to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf myRoll = 11 Then
                ' Roll 11 sits among the passing lines but names only the handler, so it does not
                ' read PassTarget.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " holds and looks"
            ElseIf myRoll = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dishes to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            ElseIf myRoll = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looking for " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf myRoll = 14 Then
                ' Roll 14 likewise names only the handler and reads no pass target.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets ready to fire off a pass"
            ElseIf myRoll = 15 Then
                ' Roll 15 is the last numbered line. With uniform draws, the roll 1 text covers
                ' six of the twenty values, about 30 in every 100 PassNormal calls.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dumps it off to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            Else
                ' Rolls 16 and up repeat the roll 1 text, so "looking to make a pass" is the most
                ' frequent passing line.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            End If
        ElseIf Situation = "PassDef" Then
            ' PassDef, PassHt, PassWt and PassDoubled each explain why the handler gave up a shot.
            ' All four read only PlayerWithBall on the team with possession and change no state,
            ' so the caller decides which one fits.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " to shoot...no, he can't get enough separation. Great hustle by the D!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants the shot but can't lose his man"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is forced to look for a pass"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks like he wanted that shot but couldn't get free"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is being smothered. What great ball pressure by his defender!"
            End If
        ElseIf Situation = "PassHt" Then
            ' The PassHt wording refers to a taller defender, but no height value is compared
            ' here. The caller chooses this situation.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to get a shot off but that height disadvantage is too much"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot over his taller defender"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants to shoot but he's got a big hand in his face"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having difficulty adjusting to his taller defender"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, his defender is just too tall for him"
            End If
        ElseIf Situation = "PassWt" Then
            ' The PassWt wording is about strength and size. As with PassHt, the text reads no
            ' rating.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really getting shoved around by his defender"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " just can't match strength with his man"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is trying to back his man down but can't do it"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is giving up alot of weight in this matchup"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is forced to give it up, he just can't match size with his man"
            End If
        ElseIf Situation = "PassDoubled" Then
            ' The PassDoubled wording assumes a double team. This method does not look at who is
            ' guarding the handler.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is swamped by the double team and can't get a shot off"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot with the double team on him"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " struggling to put up a shot with the double team on him"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really bothered by the double team"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, the double team shut him down"
            End If

            'shots
        ElseIf Situation = "ShotNormal" Then
            ' The shot-setup situations that follow only add text. Whether the shot goes in is
            ' decided elsewhere.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts up a shot"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes a shot"
            ElseIf myRoll = 3 Then
                ' Rolls 1 and 3 use the same wording but differ in LastName versus PlayerName.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a shot"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lets one go"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots"
            End If
        ElseIf Situation = "ShotDef" Then
            If myRoll = 1 Then
                ' ShotDef describes a poorly guarded shooter. Like the other shot-setup tables, it
                ' reads only PlayerWithBall and changes nothing.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has got a lot of space to put one up"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " easily puts one up over his lazy defender"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is poorly guarded...and he's going to take it"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets great separation and puts one up"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fires a shot and his defender doesn't even raise an arm"
            End If
        ElseIf Situation = "ShotHt" Then
            If myRoll = 1 Then
                ' ShotHt is the shooting counterpart of PassHt. The height edge appears only in
                ' the text, and no height is read here.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " exploits the height advantage and puts up a shot"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is tempted to take advantage of this height mismatch"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shoots easily over his shorter defender"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man has no chance of stopping this shot"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " uses the height mismatch to his advantage and puts up a shot"
            End If
        ElseIf Situation = "ShotWt" Then
            If myRoll = 1 Then
                ' ShotWt is the shooting counterpart of PassWt. The size advantage exists only in
                ' the wording.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having his way with his man down low"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " out muscles his defender and puts up a shot"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is enjoying a big weight size advantage over his man"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks to shoot - he's a beast in the post tonight!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets little resistance from his smaller defender on this shot"
            End If
        ElseIf Situation = "ShotOpen" Then
            If myRoll = 1 Then
                ' The ShotOpen wording says no defender is close. Roll 4 credits this to a double
                ' team elsewhere, which is text only.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and puts up a shot"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with no defender and he's going to shoot"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " left alone and puts up a shot"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man went to double and he's got a wide open look"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and shoots"
            End If

            'Drives
        ElseIf Situation = "DriveNormal" Then
            If myRoll = 10 Then
                ' The second draw uses the same 1 to 10 range, so nine times in ten a drive that
                ' first rolled 10 still ends on one of the first nine lines.
                myRoll = RandomRange(1, 10)
                If myRoll = 10 Then
                    ' Only this third draw reaches 11 to 14. Values 10 to 13 match their own
                    ' tests, and 14 falls to the Else, which prints the beautiful-move line.
                    myRoll = RandomRange(10, 14)
                End If
            End If
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to take his man to the basket"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is getting ready to make his move off the dribble"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " attempts to drive to the basket"
            ElseIf myRoll = 5 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to go to the hole"
            ElseIf myRoll = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a nice crossover"
            ElseIf myRoll = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shows some fancy dribbling and is going to the rim"
            ElseIf myRoll = 8 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " works the defense with some nice ball handling"
            ElseIf myRoll = 9 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is going to attack the rim"
            ElseIf myRoll = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just shook the defense with a nasty cross"
            ElseIf myRoll = 11 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " went behind the back and left the defense stunned"
            ElseIf myRoll = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " might have just broken the defender's ankle with that crossover"
            ElseIf myRoll = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just put on a dribbling clinic and is going to the hole"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts a beautiful move on the defense"
            End If
        ElseIf Situation = "Dribble" Then
            ' Dribble lines describe the handler keeping the ball. Roll 3 prints the same text as
            ' DriveNormal roll 3.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is setting up a play"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes a couple of dribbles"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " still with the ball"
            End If

            'Offensive
        ElseIf Situation = "PassOK" Then
            ' PassOK names only the receiver, so PlayerWithBall must already point at the player
            ' who caught the ball. The passer is not read on this path.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>The pass is taken by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " catches the pass"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets a pass"
            End If

        ElseIf Situation = "PassHelp" Then
            If myRoll = 1 Then
                ' PotentialAssistBy is the driver who drew help, and PlayerWithBall is the
                ' receiver of the kick-out.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws the help and makes a nice pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf myRoll = 2 Then
                ' Roll 2 names only the driver and roll 3 only the receiver, while rolls 1, 4 and
                ' 5 name both.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " drives, sees the help coming....finds the open man and hits him "
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives a sweet pass"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws an extra defender and kicks it to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " with the drive and the dish to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            End If

            'competitive offense
        ElseIf Situation = "Made3" Then
            ' Rolls 1 to 19 map to fixed lines, and only the remaining roll goes to the two-step
            ' branch at the end.
            If myRoll = 1 Then
                ' Made3 only appends text. No score, attempt or assist is recorded here, and
                ' PlayerWithBall must be the shooter on the team with possession.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " knocks it down for three!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts it through from downtown!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net!"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it through from downtown!"
            ElseIf myRoll = 5 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drills the trifecta!"
            ElseIf myRoll = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " from way downtown....BANG!"
            ElseIf myRoll = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sticks it from deep for three!"
            ElseIf myRoll = 8 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the triple try!"
            ElseIf myRoll = 9 Then
                sGamePBP = sGamePBP & "<br>There's a three pointer for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf myRoll = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shows off his range and hits the three"
            ElseIf myRoll = 11 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the long one"
            ElseIf myRoll = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles home the three ball"
            ElseIf myRoll = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful looking three pointer"
            ElseIf myRoll = 14 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fills it up from long range"
            ElseIf myRoll = 15 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the triple"
            ElseIf myRoll = 16 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries it from behind the arc!"
            ElseIf myRoll = 17 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drops in a triple off the glass! Oh My!"
            ElseIf myRoll = 18 Then
                ' With uniform draws, this text appears 39 times in 400 made threes. Twenty come
                ' from a first roll of 18, and 19 more come from the second draw in the leftover
                ' branch.
                sGamePBP = sGamePBP & "<br>SWISH! It's good for three!"
            ElseIf myRoll = 19 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " hits a three ball from DEEP!"
            Else
                ' Only the leftover roll reaches this branch. A second draw of 1 gives the
                ' bank-shot line, so with uniform draws it appears about once in 400 made threes.
                ' Every other second draw repeats the roll 18 text, which gives that line extra
                ' weight.
                myRoll = RandomRange(1, 20)
                If myRoll = 1 Then
                    sGamePBP = sGamePBP & "<br>Did " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " call the bank on that triple?"
                Else
                    sGamePBP = sGamePBP & "<br>SWISH! It's good for three!"
                End If
            End If

        ElseIf Situation = "Made2" Then
            ' Position 16 is the position every fast-break branch below sets. Here it switches a
            ' made two from jump-shot lines to layup and dunk lines. The roll drawn at the top is
            ' discarded on this path and replaced below.
            If mWorking.BallPosition = 16 Then
                ' A Rating_PrefDunk of 0 rules out every dunk line. One second draw in 20 picks
                ' the reverse layup at 5, and the rest pick layups 1 to 4. With uniform draws,
                ' such players get the reverse layup 1 time in 20.
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
                    myRoll = RandomRange(1, 20)
                    If myRoll = 1 Then
                        myRoll = 5
                    Else
                        myRoll = RandomRange(1, 4)
                    End If
                ElseIf RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk Then
                    myRoll = RandomRange(6, 9)
                Else
                    ' A failed dunk check falls back to layups 1 to 4, so only players rated 0 can
                    ' reach the reverse layup at 5.
                    myRoll = RandomRange(1, 4)
                End If

                ' Values 6 to 8 name the dunker, and 9 reaches the Else, which prints SLAM DUNK!!!
                ' with no name.
                If myRoll = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lays it in for an easy bucket"
                ElseIf myRoll = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " finishes with the soft touch around the rim"
                ElseIf myRoll = 3 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful finger roll there for the bucket"
                ElseIf myRoll = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the soft kiss off the square for two"
                ElseIf myRoll = 5 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a gorgeous reverse layup there"
                ElseIf myRoll = 6 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a monster dunk!!!"
                ElseIf myRoll = 7 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sends it down with a strong jam!!!"
                ElseIf myRoll = 8 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " flushes it home with a huge dunk!!!"
                Else
                    sGamePBP = sGamePBP & "<br>SLAM DUNK!!!"
                End If
            Else
                ' Away from position 16, the original 1 to 20 roll is used directly. Rolls 1 to 19
                ' each have their own line, and anything else gives the generic line.
                If myRoll = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the shot"
                ElseIf myRoll = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles one home"
                ElseIf myRoll = 3 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net"
                ElseIf myRoll = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " knocks the shot down"
                ElseIf myRoll = 5 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the deuce"
                ElseIf myRoll = 6 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a great looking bucket there"
                ElseIf myRoll = 7 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a tough shot in traffic"
                ElseIf myRoll = 8 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with the kiss off the glass!"
                ElseIf myRoll = 9 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fills it up"
                ElseIf myRoll = 10 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the bucket"
                ElseIf myRoll = 11 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " scores. How in the world did he get that one to fall?"
                ElseIf myRoll = 12 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries the J"
                ElseIf myRoll = 13 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is good"
                ElseIf myRoll = 14 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot hits the iron, bounces up and in!"
                ElseIf myRoll = 15 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a textbook jumper"
                ElseIf myRoll = 16 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it to fall"
                ElseIf myRoll = 17 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " got a great look there and knocked it down"
                ElseIf myRoll = 18 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " made it look easy there"
                ElseIf myRoll = 19 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " playing some sweet string music tonight"
                Else
                    ' Roll 20 lands here. This is the only Made2 line off the fast break that
                    ' names nobody.
                    sGamePBP = sGamePBP & "<br>It's Good!"
                End If
            End If

        ElseIf Situation = "Missed" Then
            ' Rolls 1 to 19 each have their own miss line, and any other roll gives the generic
            ' line at the end.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " missed that one"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed that one badly"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the iron"
            ElseIf myRoll = 4 Then
                ' Rolls 4, 8, 11 and 15 and the fallback name nobody, so they read no roster
                ' index.
                sGamePBP = sGamePBP & "<br>BRICK!"
            ElseIf myRoll = 5 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't find the mark"
            ElseIf myRoll = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes up short"
            ElseIf myRoll = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot rattles in and out"
            ElseIf myRoll = 8 Then
                sGamePBP = sGamePBP & "<br>The shot is off the mark"
            ElseIf myRoll = 9 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " had a good look but couldn't convert"
            ElseIf myRoll = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the glass and bounces away"
            ElseIf myRoll = 11 Then
                sGamePBP = sGamePBP & "<br>The shot rattles out"
            ElseIf myRoll = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was a little too strong on that one"
            ElseIf myRoll = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits the iron and bounces off"
            ElseIf myRoll = 14 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " clangs one off the rim"
            ElseIf myRoll = 15 Then
                sGamePBP = sGamePBP & "<br>No good. That one barely grazed the rim"
            ElseIf myRoll = 16 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't get the shot to fall"
            ElseIf myRoll = 17 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " didn't get a real good look at that one"
            ElseIf myRoll = 18 Then
                sGamePBP = sGamePBP & "<br>I bet " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " wishes he could have that one back"
            ElseIf myRoll = 19 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a good look but can't get it to fall"
            Else
                sGamePBP = sGamePBP & "<br>It's off the mark!"
            End If
        ElseIf Situation = "Blocked" Then
            ' Blocked names intDefender, while Blocked2 below names intDefender2. The caller picks
            ' the situation that matches the player who made the block.
            If myRoll = 1 Then
                ' Blocked lines name only the blocker. The shooter at PlayerWithBall is not read.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " with the block!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " got a piece of that shot!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>The shot is rejected by " & mInGame(mWorking.Defenders, intDefender).PlayerName
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>What a fantastic block by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " says get that stuff outta here!"
            End If
        ElseIf Situation = "Blocked2" Then
            ' This is the same text as Blocked, but it names intDefender2 as the blocker.
            If myRoll = 1 Then
                ' Blocked2 also names only the blocker. intDefender2 is not declared in this
                ' method and must hold a slot on the Defenders team.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).PlayerName & " with the block!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " got a piece of that shot!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>The shot is rejected by " & mInGame(mWorking.Defenders, intDefender2).PlayerName
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>What a fantastic block by " & mInGame(mWorking.Defenders, intDefender2).PlayerName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " says get that stuff outta here!"
            End If
        ElseIf Situation = "DefRebound" Then
            ' Here mWorking.Possession is the rebounding team, so possession must already have
            ' changed before this call.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            ElseIf myRoll = 2 Then
                ' Only roll 2 says defensive. Rolls 1, 3 and 4 print the same text as the matching
                ' OffRebound rolls, and roll 5 differs only in its closing words.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the defensive rebound"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with the rebound"
            End If
        ElseIf Situation = "OffRebound" Then
            ' An offensive rebound keeps possession, and PlayerWithBall is the rebounder.
            If myRoll = 1 Then
                ' Rolls 1, 3 and 4 match DefRebound, so only rolls 2 and 5 tell the reader the
                ' rebound was offensive.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the offensive rebound"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with an offensive rebound"
            End If
        ElseIf Situation = "TeamReb1" Then
            ' The three team-rebound situations use fixed text and ignore the roll.
            sGamePBP = sGamePBP & "<br>The ball is knocked out of bounds by the offense"
        ElseIf Situation = "TeamReb2" Then
            ' TeamReb2 names no team, so neither team index is read. Which side gets the ball is
            ' decided elsewhere.
            sGamePBP = sGamePBP & "<br>The ball bounces out of bounds"
        ElseIf Situation = "TeamReb3" Then
            ' TeamReb3 puts the ball out off the defense. Like the other two, it only appends
            ' text.
            sGamePBP = sGamePBP & "<br>The ball is knocked out of bounds by the defense"

        ElseIf Situation = "FBMake" Then
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If myRoll <= 2 Then
                    myRoll = 4
                ElseIf myRoll = 3 Then
                    myRoll = 5
                End If
            Else
                If myRoll = 4 Then
                    myRoll = 1
                ElseIf myRoll = 5 Then
                    myRoll = 2
                End If
            End If
            ' The position is set whether or not the finish follows. Later logic that reads
            ' BallPosition, such as a Made2 call, then treats the play as finished at the basket.
            mWorking.BallPosition = 16
            ' For example, a rating of 1 with a roll of 3 is remapped to 5 and prints the
            ' easy-bucket line. A rating of 50 with a roll of 5 is remapped to 2 and prints the
            ' thunderous-dunk line.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " slams it home on the fast break!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a thunderous dunk on the break!!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>WOW! What a jam on the break by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " lays one in on the break"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with an easy bucket on the fast break"
            End If
            ' The foul count is printed as currently stored in mInGameStats. The caller must
            ' record the foul before this call for the text to show this foul's number. The
            ' fouling defender here is intBack, not intDefender.
            If mWorking.FoulOnPlay = True Then
                ' When FoulOnPlay is True, two more br-separated pieces follow the scoring line,
                ' so the call appends three in all. When it is False, the call ends after the
                ' scoring line.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
            End If

        ElseIf Situation = "FBMiss" Then
            ' This uses the same remap as FBMake, so a missed fast break is only described as a
            ' missed dunk when the player's rating would allow a dunk.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If myRoll <= 2 Then
                    myRoll = 4
                ElseIf myRoll = 3 Then
                    myRoll = 5
                End If
            Else
                If myRoll = 4 Then
                    myRoll = 1
                ElseIf myRoll = 5 Then
                    myRoll = 2
                End If
            End If
            ' BallPosition is set to 16 on a miss as well. A Made2 call made before anything else
            ' changes it would therefore choose from the layup and dunk lines.
            mWorking.BallPosition = 16
            ' After the remap, ratings below 2 reach only the layup misses at 4 and 5, and ratings
            ' of 2 or more reach only the dunk misses at 1 to 3.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the breakaway dunk!!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " goes for a dunk on the break but misses!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>Oh My! I can't believe " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed the wide open dunk on the break!"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>How embarassing, " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " had a wide open layup on the break and choked!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " blows a breakaway layup!"
            End If
            ' intBack is named as the fouling defender here as well, and the same rule on the
            ' stored foul count applies.
            If mWorking.FoulOnPlay = True Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
            End If

        ElseIf Situation = "FBMakewPass" Then
            ' This uses the same dunk-or-layup remap as FBMake. Here PotentialAssistBy is the
            ' passer and PlayerWithBall is the finisher.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If myRoll <= 2 Then
                    myRoll = 4
                ElseIf myRoll = 3 Then
                    myRoll = 5
                End If
            Else
                If myRoll = 4 Then
                    myRoll = 1
                ElseIf myRoll = 5 Then
                    myRoll = 2
                End If
            End If
            ' As in FBMake, position 16 is set before any text, so the state change happens
            ' whichever line is chosen.
            mWorking.BallPosition = 16
            ' Every FBMakewPass line names both players, so PotentialAssistBy and PlayerWithBall
            ' must both index players on the team with possession. Rolls 1 to 3 describe dunks and
            ' rolls 4 and 5 describe other finishes, matching the remap above.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who throws down a jam!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who slams it down on the break"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " for a jam on the break!"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " and lays it in on the break"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who scores on the break"
            End If
            ' The foul line names intBack, and it is appended after the scoring line for the pass.
            If mWorking.FoulOnPlay = True Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
            End If

        ElseIf Situation = "FBMisswPass" Then
            ' This uses the same dunk-or-layup remap as FBMake, applied to the missed finish after
            ' a pass.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If myRoll <= 2 Then
                    myRoll = 4
                ElseIf myRoll = 3 Then
                    myRoll = 5
                End If
            Else
                If myRoll = 4 Then
                    myRoll = 1
                ElseIf myRoll = 5 Then
                    myRoll = 2
                End If
            End If
            ' BallPosition goes to 16 here too, with the same effect on a later Made2 call.
            mWorking.BallPosition = 16
            ' Every line names both the passer and the finisher. After the remap, ratings of 2 or
            ' more choose among rolls 1 to 3, and lower ratings choose between 4 and 5.
            If myRoll = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " but he misses the easy score!"
            ElseIf myRoll = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who chokes on a wide open dunk!"
            ElseIf myRoll = 3 Then
                sGamePBP = sGamePBP & "<br>WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " but he bricks the jam!!"
            ElseIf myRoll = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " but can't convert on the layup!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who misses the layup on the break!"
            End If
            ' The foul line names intBack and follows the missed-finish line.
            If mWorking.FoulOnPlay = True Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
            End If
        ElseIf Situation = "PassStop" Then
            ' Only these ball positions produce the kicked-ball text and the shot clock reset. At
            ' every other position the pass is described as deflected out of bounds, and the clock
            ' is left untouched.
            If mWorking.BallPosition = 1 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Or mWorking.BallPosition = 15 Then
                ' Roll 1 reads the intended receiver at PlayerWithBall, rolls 2 and 4 read the
                ' passer at PotentialAssistBy, and rolls 3 and 5 name nobody.
                If myRoll = 1 Then
                    sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was kicked by his defender."
                ElseIf myRoll = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "'s pass is kicked by the defense - it may be illegal but still effective at stopping the pass!"
                ElseIf myRoll = 3 Then
                    sGamePBP = sGamePBP & "<br>The pass is stopped but it was off the defender's foot - a kicked ball"
                ElseIf myRoll = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass is off the defender's foot and whistled dead"
                Else
                    sGamePBP = sGamePBP & "<br>The pass is knocked away...but the ref calls a kicked ball"
                End If
                ' After a kicked ball, the shot clock is raised to 14 if it is below that, and
                ' never lowered. In the final minute it is capped at the seconds left on the game
                ' clock. For example, with 0:09 left and 5 on the shot clock it becomes 9, but
                ' with 1:09 left it becomes 14.
                If mWorking.ShotClock < 14 Then
                    ' Minutes above 0 means at least a full minute remains, so 14 is set without
                    ' looking at Seconds.
                    If mWorking.Minutes > 0 Then
                        mWorking.ShotClock = 14
                    Else
                        ' With Minutes at 0, the result is the smaller of 14 and Seconds, so a
                        ' shot clock that was below 14 is not raised past the time left. With 0:20
                        ' left it becomes 14, and with 0:00 left it becomes 0.
                        If mWorking.Seconds < 14 Then
                            mWorking.ShotClock = mWorking.Seconds
                        Else
                            mWorking.ShotClock = 14
                        End If
                    End If
                End If
            Else
                ' The out-of-bounds path changes no game state. It only appends text.
                If myRoll = 1 Then
                    ' Roll 1 reads the intended receiver, roll 2 the passer, roll 4 both, and
                    ' rolls 3 and 5 nobody.
                    sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was knocked out of bounds"
                ElseIf myRoll = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " has his pass deflected out of bounds"
                ElseIf myRoll = 3 Then
                    sGamePBP = sGamePBP & "<br>The pass goes out of bounds but the ref says it was last touched by the defense"
                ElseIf myRoll = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was deflected out of bounds"
                Else
                    sGamePBP = sGamePBP & "<br>The pass was deflected out of bounds"
                End If
            End If
        End If

    End Sub

End Class
