' Turns one simulated basketball event into play-by-play output: commentary text, a coloured team
' label, and for turnovers, fouls, shots and rebounds a game-cast row through DisplayGC.
' DisplayPBP is handed a situation name, draws a random number to pick one of several phrasings,
' appends that sentence to the running sGamePBP log and builds sPBPLabel from the team's colour
' and logo. It reads shared game state (mWorking, mInGame, mInGameStats, mTeam, mPossession and
' the slots intDefender, intDefender2 and intBack), so the caller must set possession, ball
' holder, passer and defender slots before calling. A few branches also change state: fast-break
' branches set mWorking.BallPosition, PassStop can lower the shot clock, and Made2 sets bDunkMade
' and bLayupMade. Some branches also play sounds or swap the #imgref picture, and the method ends
' by pushing the log and the label to the page.
Imports System.Data.SQLite
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Situation is passed ByRef, but the method only compares it and never assigns it, so the
    ''' caller's string is unchanged. Branches are matched in order by exact name in one If/ElseIf
    ''' chain. A name that matches none of them skips all of it and goes straight to the two page
    ''' writes at the end. Everything the text names comes from the current mWorking fields, so this
    ''' call must come after the simulation has settled who holds the ball for the event being
    ''' described.
    ''' </summary>
    Private Sub DisplayPBP(ByRef Situation As String)

        ' iRandom picks which phrasing a branch uses. Several branches overwrite it later
        ' (DriveNormal, Made3, Made2, the fast-break branches), so its meaning is only fixed
        ' inside each branch.
        Dim iRandom As Integer
        ' These four situations have up to twenty phrasings each, so they draw from a wider range.
        ' A branch's final Else catches every value its ElseIf tests do not name.
        If Situation = "Made2" Or Situation = "Made3" Or Situation = "Missed" Or Situation = "PassNormal" Then
            iRandom = RandomRange(1, 20)
        ElseIf Situation = "DriveNormal" Then
            ' DriveNormal draws from 1 to 10 here. The value 10 triggers a further draw inside the
            ' branch, which can reach rarer lines numbered up to 14.
            iRandom = RandomRange(1, 10)
        Else
            ' Every other situation has five phrasings, tested as 1 to 4 plus a final Else. The
            ' fast-break branches remap this value by the shooter's dunk rating before using it.
            iRandom = RandomRange(1, 5)
        End If

        ' Each branch builds a new sPBPLabel, and the last assignment in the branch wins. A foul
        ' on a fast break therefore replaces the scoring label. Unlike sGamePBP, the label is not
        ' accumulated, so #labpbp only ever shows the latest event.
        Dim sPBPLabel As String

        ' By the time JumpBall is reported, mWorking.Possession is already the team that won the
        ' tip. In the text, slot 5 of that team does the jumping and slot 1 receives the tip.
        ' Variant 4 names slot 5 of mWorking.Defenders as the player who lost the jump.
        If Situation = "JumpBall" Then
            If iRandom = 1 Then
                ' Each commentary line is added as "<br>" plus a sentence, so sGamePBP grows by
                ' one line per call and is never trimmed here. Lines that name a player use either
                ' LastName or PlayerName, depending on the variant.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).LastName & " tips the ball back to " & mInGame(mWorking.Possession, 1).LastName & " for " & mTeam(mWorking.Possession).CityName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " wins the jump for " & mTeam(mWorking.Possession).CityName
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " wins the jump ball"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " outjumps " & mInGame(mWorking.Defenders, 5).PlayerName & " to win the tip off"
            Else
                sGamePBP = sGamePBP & "<br>" & "The ball goes up...and " & mTeam(mWorking.Possession).CityName & " gets control of the ball"
            End If

            ' FromOle reads the team's stored PrimeColor as an OLE colour value, and ToHtml turns
            ' it into a CSS colour string. The label then gets that team colour as its background,
            ' white text, and a 20-pixel logo loaded from the logos folder by the team's LogoPath.
            ' Most later labels repeat this same markup with a different team and sentence.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " &
            mTeam(mWorking.Possession).CityName & " wins the jump </div>"

        ElseIf Situation = "Inbound" Then

            ' The "chant" sound is played for inbounds and for bringing the ball up. It does not
            ' depend on which team has the ball.
            PlayGameSound("chant")

            ' PlayerWithBall must already be the player who received the inbound pass. Every
            ' variant except variant 3, which names only the team, reads that slot.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & "The ball is inbounded to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets the inbounds pass"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " inbounds the ball"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & "The ball is passed in to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes the inbounds pass"
            End If

            ' The label spells out FirstName and LastName separately, while the log lines use
            ' PlayerName or LastName. Changing name fields therefore affects the label and the log
            ' in different places.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Ball inbounded to " &
            mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"

        ElseIf Situation = "BallUp" Then
            '8/12/22 Just a little notification that team has brought it up
            PlayGameSound("chant")

            ' This branch plays the same chant as Inbound and has five phrasings. All of them name
            ' PlayerWithBall as the player crossing half court.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball over half court"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dribbles the ball over half court"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it across the timeline"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dribbles it up to the top of the key"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances the ball past midcourt"
            End If

            ' The label is built in the colours of the team with the ball and names the ball
            ' handler in full.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " &
            mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it up </div>"

        ElseIf Situation = "Outlet" Then

            ' For an outlet, PotentialAssistBy is the passer and PlayerWithBall is the receiver.
            ' The caller must already have moved the ball to the receiver before calling. Variant
            ' 4 puts the receiver first and the passer second.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the outlet pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            End If
            ' The label names the passer by last name only and the receiver in full, in the team's
            ' colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets to " &
            mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"

        ElseIf Situation = "PressPass" Then

            ' PressPass uses the same roles as Outlet: PotentialAssistBy passes and PlayerWithBall
            ' receives. Only the wording changes, for passes against pressure.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            End If
            ' The label wording "passes to" is what tells a press pass apart from an outlet in the
            ' label area.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " &
            mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"

        ElseIf Situation = "DribbleStolen" Then

            ' The crowd sound depends on whether the team at index 0 is defending. A steal by team
            ' 0 gets "cheer", and a steal by the other team gets "ohh". The same split is used by
            ' every steal, violation and block branch.
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' intDefender is the defending slot that made the steal, and it must be set before
            ' this call. PlayerWithBall is still the offensive player who lost the ball, so this
            ' call has to come before possession changes.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " rips the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steals the dribble!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " makes a great defensive play and takes the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has the ball stripped by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            End If
            ' The steal label uses the defending team's colour and logo, because the defenders
            ' made the play.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals the dribble </div>"

            ' DisplayGC takes four strings: the game clock, a logo image, the event text and the
            ' score. The clock is minutes followed by seconds padded to two digits, so 7 minutes
            ' and 5 seconds shows as "7:05". The score is always written away first, then home.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
            mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals ball (" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " turnover)",
            mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "PassStolen" Then

            ' PassStolen uses the same crowd-sound rule as DribbleStolen: team 0 defending gets
            ' "cheer", otherwise "ohh".
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' In a pass steal, the player who loses the ball is the passer, PotentialAssistBy, not
            ' PlayerWithBall. Variants 2 and 5 name only the defender.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " intercepts the pass!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steps in and picks off the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass was stolen by " & mInGame(mWorking.Defenders, intDefender).LastName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " picks off the bad pass!"
            End If

            ' Like the dribble steal, this label is drawn in the defenders' colours and names the
            ' intDefender player in full.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass </div>"

            ' The game-cast row charges the turnover to the passer. It uses the same clock and
            ' score format as the other rows.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
            mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals pass (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " turnover)",
            mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "TenSeconds" Then
            'eight second violation
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/8sec.png'>")
            ' TenSeconds reports an eight-second violation: the #imgref picture is switched to the
            ' 8sec image and a whistle sounds before the crowd reaction.
            PlayGameSound("whistle")

            ' As with steals, a violation forced while team 0 defends draws "cheer", and one
            ' forced by the other team draws "ohh".
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' Variant 1 and the Else line have the same text, so that sentence covers two of the
            ' five values. Variant 4 words the call as a backcourt violation, while the label and
            ' game cast still say eight seconds.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>The referee calls an eight second violation!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Defenders).CityName & " forces an eight second violation!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " is whistled for an eight second violation!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).CityName & " is whistled for a backcourt violation!"
            Else
                sGamePBP = sGamePBP & "<br>The referee calls an eight second violation!"
            End If

            ' This label is a plain black label with no team colour or logo, unlike most other
            ' labels.
            sPBPLabel = "<div class='ui large black label'>Eight Second violation </div>"

            ' The violation row is shown under the offensive team's logo and names the current
            ' ball handler.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
           mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " eight second violation",
           mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "BadPass" Then

            ' BadPass marks a dead-ball turnover: it sets the deadball_to picture and blows the
            ' whistle, then plays the crowd sound by the team-0 rule.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball_to.png'>")
            PlayGameSound("whistle")

            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' PotentialAssistBy is the passer and PlayerWithBall the intended receiver. Variant 1
            ' blames the receiver for not handling the pass, variant 5 names nobody, and the other
            ' variants name the passer.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't handle the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " throws a terrible pass over the head of " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>Whoa! That was a horrible pass out of bounds by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " sails out of bounds"
            Else
                sGamePBP = sGamePBP & "<br>That pass is in the seats, folks!"
            End If

            ' Whatever the text says, the label and the game cast both charge the passer with
            ' throwing the ball away.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " throws the pass away </div>"

            ' The turnover row is shown under the offensive team's logo and names
            ' PotentialAssistBy.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
            mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " turnover",
            mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "BadDribble" Then

            ' BadDribble is a traveling call on the ball handler. It uses the travel picture and
            ' the same whistle and crowd sound sequence as the other violations.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/travel.png'>")
            PlayGameSound("whistle")

            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' All five phrasings name PlayerWithBall as the player who traveled.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for traveling!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & "Traveling violation called on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " has been called for traveling!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " took too many steps there!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " traveled!"
            End If
            ' The label says the player turns it over, in his own team's colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turns it over </div>"

            ' The game-cast row records a turnover for the ball handler.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                    mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turnover",
                    mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "BadShotDribble" Then

            ' BadShotDribble is a travel called while shooting. It shares the travel picture and
            ' sound sequence with BadDribble but has its own phrasings.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/travel.png'>")
            PlayGameSound("whistle")

            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' Variant 4 describes a basket that is waved off. No score change is made in this
            ' method, so the score in the game-cast row is whatever mWorking already holds.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot...but there's a whistle. The ref says he traveled!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>The ref blows the whistle. He says " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " moved his pivot foot!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot goes up...but its not going to count - traveling has been called!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts one in....NO! The ref is waiving off the basket and calling a travel."
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a traveling violation!"
            End If
            ' The label and the game-cast row match BadDribble's, so both kinds of travel look the
            ' same outside the commentary line.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turns it over </div>"

            ' This row is recorded as a plain turnover for the shooter.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turnover",
                        mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "Foul" Then

            ' A defensive foul sets the def_foul picture before the whistle.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>")

            PlayGameSound("whistle")
            ' The crowd sounds here are the reverse of the steal branches: a foul committed while
            ' team 0 defends draws "boo", and a foul by the other team draws "cheer".
            If mWorking.Defenders = 0 Then
                PlayGameSound("boo")
            Else
                PlayGameSound("cheer")
            End If

            ' The foul count is read from mInGameStats as it stands. It includes this foul only if
            ' the caller recorded the foul before calling. The label a few lines down shows the
            ' same number.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            Else
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            End If

            ' The label is in the fouling team's colours and shows the player's foul total in
            ' brackets, for example "(3)" for a third foul.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
              "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intDefender).Fouls & ") </div>"

            ' The game-cast row records a personal foul under the defending team's logo.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
              mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " personal foul",
              mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "And1" Then

            ' And1 repeats Foul's text, label and game-cast row. The only difference is the and1
            ' picture. No basket is announced or scored in this branch.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>")
            PlayGameSound("whistle")
            If mWorking.Defenders = 0 Then
                PlayGameSound("boo")
            Else
                PlayGameSound("cheer")
            End If

            ' The five phrasings are the same as Foul's and read the same stored foul count for
            ' intDefender.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            Else
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            End If

            ' The label is identical to the one in the Foul branch.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
              "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intDefender).Fouls & ") </div>"

            ' Only the personal foul is logged here. Any made basket on the play has to be
            ' reported by a separate call.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
              mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " personal foul",
              mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "OffFoul" Then
            'Player with ball is called for the foul

            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/off_foul.png'>")

            PlayGameSound("whistle")

            ' For an offensive foul the crowd sounds are swapped: team 0 defending draws "cheer"
            ' (its opponent fouled), otherwise "boo".
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("boo")
            End If

            ' The foul count comes from the offensive player's stats. Variant 2 also names the
            ' intDefender player who drew the charge, so that slot must be valid here too.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for the offensive foul! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " draws the charge! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is whistled for the charge! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " commits the offensive foul! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            Else
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            End If

            ' The offensive-foul label is built in the offense's colours, because the foul is
            ' charged to the ball handler.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
              "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge (" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & ") </div>"

            ' The offensive-foul row is shown under the offense's logo.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
              mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " offensive foul",
              mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "Injury" Then

            ' All five values give the same sentence, and no player is named. The caller has to
            ' report who was hurt, if that is wanted.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            Else
                sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            End If
            ' The label is a plain red label with no team colour. No game-cast row is added for an
            ' injury.
            sPBPLabel = "<div class='ui large red label'> Injured Player </div>"

        ElseIf Situation = "PassNormal" Then

            ' PassNormal draws from 1 to 20. Variants 1 to 4, 11 and 14 describe only the passer.
            ' The others also name the target, read from mPossession.PassTarget rather than from
            ' mWorking.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " surveys the defense"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fires off a pass"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks for an open man"
            ElseIf iRandom = 5 Then
                ' mPossession.PassTarget must already hold a valid slot of the team with the ball,
                ' or the name lookup in this and the later target variants fails.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " swings it over to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf iRandom = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " kicks it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf iRandom = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " looking to send it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf iRandom = 8 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " over to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            ElseIf iRandom = 9 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf iRandom = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " delivers a pass to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf iRandom = 11 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " holds and looks"
            ElseIf iRandom = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dishes to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            ElseIf iRandom = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looking for " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ElseIf iRandom = 14 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets ready to fire off a pass"
            ElseIf iRandom = 15 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dumps it off to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            Else
                ' Values 16 to 20 all reach this Else, which repeats variant 1's sentence. That
                ' line therefore covers six of the twenty values.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            End If
            ' Whatever the commentary line says, the label only says the ball handler makes a
            ' pass, and no game-cast row is added.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a pass </div>"

        ElseIf Situation = "PassDef" Then

            ' PassDef, PassHt, PassWt and PassDoubled all describe a player who wanted to shoot
            ' but had to pass. They differ only in the reason: defensive pressure, height, weight
            ' or a double team.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " to shoot...no, he can't get enough separation. Great hustle by the D!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants the shot but can't lose his man"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is forced to look for a pass"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks like he wanted that shot but couldn't get free"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is being smothered. What great ball pressure by his defender!"
            End If
            ' This "can't get his shot off" label is shared word for word by PassDef, PassHt and
            ' PassWt.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"

        ElseIf Situation = "PassHt" Then

            ' The height variant gives the same result as PassDef. Only the reason for passing
            ' changes.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to get a shot off but that height disadvantage is too much"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot over his taller defender"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants to shoot but he's got a big hand in his face"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having difficulty adjusting to his taller defender"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, his defender is just too tall for him"
            End If

            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"

        ElseIf Situation = "PassWt" Then

            ' The weight variant blames a stronger defender.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really getting shoved around by his defender"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " just can't match strength with his man"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is trying to back his man down but can't do it"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is giving up alot of weight in this matchup"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is forced to give it up, he just can't match size with his man"
            End If
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"

        ElseIf Situation = "PassDoubled" Then

            ' The double-team variant gets its own label below instead of the shared one.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is swamped by the double team and can't get a shot off"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot with the double team on him"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " struggling to put up a shot with the double team on him"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really bothered by the double team"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, the double team shut him down"
            End If

            ' The label names the ball handler as double teamed, in his team's colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is double teamed </div>"

        ElseIf Situation = "ShotNormal" Then

            ' ShotNormal announces an attempt before the result is known. The outcome is reported
            ' by a later call, such as Made2, Made3, Missed or Blocked.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts up a shot"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes a shot"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a shot"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lets one go"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots"
            End If
            ' The shot attempt gets a label but no game-cast row. Only the result of the shot is
            ' logged there.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the shot </div>"

        ElseIf Situation = "ShotDef" Then

            ' ShotDef, ShotHt, ShotWt and ShotOpen give reasons the shooter had room: weak
            ' defence, height, weight, or no defender at all.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has got a lot of space to put one up"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " easily puts one up over his lazy defender"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is poorly guarded...and he's going to take it"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets great separation and puts one up"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fires a shot and his defender doesn't even raise an arm"
            End If
            ' The "takes the open shot" label is shared by ShotDef, ShotHt, ShotWt and ShotOpen,
            ' so the reason only appears in the log line.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"

        ElseIf Situation = "ShotHt" Then

            ' The height-advantage phrasings read only the ball handler. No defender slot is
            ' needed here.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " exploits the height advantage and puts up a shot"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is tempted to take advantage of this height mismatch"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shoots easily over his shorter defender"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man has no chance of stopping this shot"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " uses the height mismatch to his advantage and puts up a shot"
            End If
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"

        ElseIf Situation = "ShotWt" Then

            ' The weight-advantage phrasings follow the same pattern as the height ones.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having his way with his man down low"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " out muscles his defender and puts up a shot"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is enjoying a big weight size advantage over his man"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks to shoot - he's a beast in the post tonight!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets little resistance from his smaller defender on this shot"
            End If
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"

        ElseIf Situation = "ShotOpen" Then

            ' Variant 4 says the shooter's man left to double team. The code does not check this;
            ' it is wording only.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and puts up a shot"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with no defender and he's going to shoot"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " left alone and puts up a shot"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man went to double and he's got a wide open look"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and shoots"
            End If
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"

        ElseIf Situation = "DriveNormal" Then

            ' The rare drive lines sit behind repeated draws. A first draw of 10 leads to a second
            ' draw from 1 to 10. If that draw is 1 to 9, its ordinary line is used; if it is 10
            ' again, a third draw from 10 to 14 picks among the showier lines.
            If iRandom = 10 Then
                iRandom = RandomRange(1, 10)
                If iRandom = 10 Then iRandom = RandomRange(10, 14)
            End If

            ' After the optional re-draw, values 1 to 9 select the ordinary drive lines.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to take his man to the basket"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is getting ready to make his move off the dribble"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " attempts to drive to the basket"
            ElseIf iRandom = 5 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to go to the hole"
            ElseIf iRandom = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a nice crossover"
            ElseIf iRandom = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shows some fancy dribbling and is going to the rim"
            ElseIf iRandom = 8 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " works the defense with some nice ball handling"
            ElseIf iRandom = 9 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is going to attack the rim"
            ElseIf iRandom = 10 Then
                ' Values 10 to 13 are reached only through the double 10 above.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just shook the defense with a nasty cross"
            ElseIf iRandom = 11 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " went behind the back and left the defense stunned"
            ElseIf iRandom = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " might have just broken the defender's ankle with that crossover"
            ElseIf iRandom = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just put on a dribbling clinic and is going to the hole"
            Else
                ' This Else catches 14, the top value of the third draw.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts a beautiful move on the defense"
            End If
            ' Every drive gets the same "drives to the basket" label, however rare the commentary
            ' line was.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drives to the basket </div>"

        ElseIf Situation = "Dribble" Then

            ' Dribble covers a ball handler who holds the ball without passing, shooting or
            ' driving. It adds no game-cast row.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is setting up a play"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes a couple of dribbles"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " still with the ball"
            End If
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble </div>"

        ElseIf Situation = "PassOK" Then

            ' PassOK reports a completed pass, so PlayerWithBall must already be the receiver when
            ' this is called.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>The pass is taken by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " catches the pass"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets a pass"
            End If
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball </div>"

        ElseIf Situation = "PassHelp" Then

            ' In PassHelp, PotentialAssistBy is the driver who drew help and PlayerWithBall the
            ' player who got the pass. Variant 2 names only the passer and variant 3 only the
            ' receiver.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws the help and makes a nice pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " drives, sees the help coming....finds the open man and hits him "
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives a sweet pass"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws an extra defender and kicks it to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " with the drive and the dish to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            End If
            ' The label credits the receiver with getting a great pass rather than naming the
            ' passer.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
            "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass </div>"

        ElseIf Situation = "Made3" Then

            ' Made3 reports a three that has already scored, so mWorking's score should include
            ' the three points before this call. Values 1 to 19 each have their own line.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " knocks it down for three!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts it through from downtown!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it through from downtown!"
            ElseIf iRandom = 5 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drills the trifecta!"
            ElseIf iRandom = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " from way downtown....BANG!"
            ElseIf iRandom = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sticks it from deep for three!"
            ElseIf iRandom = 8 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the triple try!"
            ElseIf iRandom = 9 Then
                sGamePBP = sGamePBP & "<br>" & "There's a three pointer for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ElseIf iRandom = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shows off his range and hits the three"
            ElseIf iRandom = 11 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the long one"
            ElseIf iRandom = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles home the three ball"
            ElseIf iRandom = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful looking three pointer"
            ElseIf iRandom = 14 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fills it up from long range"
            ElseIf iRandom = 15 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the triple"
            ElseIf iRandom = 16 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries it from behind the arc!"
            ElseIf iRandom = 17 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drops in a triple off the glass! Oh My!"
            ElseIf iRandom = 18 Then
                ' Variant 18's sentence is the same as the usual result of the Else below, so
                ' "SWISH" comes up more often than any other line.
                sGamePBP = sGamePBP & "<br>" & "SWISH! It's good for three!"
            ElseIf iRandom = 19 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " hits a three ball from DEEP!"
            Else
                ' A draw of 20 leads to a second draw from 1 to 20. Only a 1 there gives the
                ' bank-shot joke; any other value gives the swish line. For example, 20 then 7
                ' prints "SWISH! It's good for three!".
                iRandom = RandomRange(1, 20)
                If iRandom = 1 Then
                    sGamePBP = sGamePBP & "<br>" & "Did " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " call the bank on that triple?"
                Else
                    sGamePBP = sGamePBP & "<br>" & "SWISH! It's good for three!"
                End If
            End If

            ' The label names the shooter in full and calls the shot a three pointer, in the
            ' scoring team's colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
              "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a three pointer </div>"

            ' A PotentialAssistBy of 0 or less means no assist, so player slots used as passers
            ' must be 1 or higher. Scoring rows wrap both the text and the score in bold.
            If mWorking.PotentialAssistBy > 0 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
              "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes three point jump shot (" &
              mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
              "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
              "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes three point jump shot</b>",
              "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            End If
        ElseIf Situation = "Made2" Then
            ' Both flags are cleared first, so at most one of them is True when Made2 ends. If the
            ' shot is not at ball position 16, both stay False.
            bDunkMade = False
            bLayupMade = False
            ' Ball position 16 selects the layup and dunk texts; the other positions are reported
            ' as jump shots by distance.
            If mWorking.BallPosition = 16 Then
                ' A player with a dunk rating of 0 is never given a dunk line; he gets one of the
                ' layup variants.
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
                    ' For such a player, a 1 in a 1-to-20 draw gives the reverse layup (variant
                    ' 5); otherwise one of layups 1 to 4 is picked.
                    iRandom = RandomRange(1, 20)
                    If iRandom = 1 Then
                        iRandom = 5
                    Else
                        iRandom = RandomRange(1, 4)
                    End If
                Else
                    'Hit the dunk
                    If RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk Then
                        iRandom = RandomRange(6, 9)
                    Else
                        ' The fallback layup draw stops at 4, so a player with any dunk rating
                        ' above 0 never gets the reverse layup line.
                        iRandom = RandomRange(1, 4)
                    End If
                End If

                ' Variants 1 to 5 are layups and set bLayupMade. Each branch builds its own label,
                ' because this path skips the shared label that jump shots use.
                If iRandom = 1 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lays it in for an easy bucket"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf iRandom = 2 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " finishes with the soft touch around the rim"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf iRandom = 3 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful finger roll there for the bucket"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf iRandom = 4 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the soft kiss off the square for two"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf iRandom = 5 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a gorgeous reverse layup there"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf iRandom = 6 Then
                    ' Variants 6 to 9 are dunks and set bDunkMade, which picks the dunk row below.
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a monster dunk!!!"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                ElseIf iRandom = 7 Then
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sends it down with a strong jam!!!"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                ElseIf iRandom = 8 Then
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " flushes it home with a huge dunk!!!"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                Else
                    ' The Else is reached by 9, the top of the dunk draw, and also by any value
                    ' not tested above.
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & "SLAM DUNK!!!"
                    sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                End If
                ' The game-cast row is chosen by the flag rather than by iRandom, and the assist
                ' is added only when PotentialAssistBy is above 0.
                If bDunkMade Then
                    If mWorking.PotentialAssistBy > 0 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk (" &
                        mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    Else
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                Else
                    If mWorking.PotentialAssistBy > 0 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup (" &
                        mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    Else
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                End If
            Else
                ' Away from the rim, iRandom is still the original 1-to-20 draw. Each value from 1
                ' to 19 has its own line, and 20 reaches "It's Good!".
                If iRandom = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the shot"
                ElseIf iRandom = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles one home"
                ElseIf iRandom = 3 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net"
                ElseIf iRandom = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " knocks the shot down"
                ElseIf iRandom = 5 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the deuce"
                ElseIf iRandom = 6 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a great looking bucket there"
                ElseIf iRandom = 7 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a tough shot in traffic"
                ElseIf iRandom = 8 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with the kiss off the glass!"
                ElseIf iRandom = 9 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fills it up"
                ElseIf iRandom = 10 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the bucket"
                ElseIf iRandom = 11 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " scores. How in the world did he get that one to fall?"
                ElseIf iRandom = 12 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries the J"
                ElseIf iRandom = 13 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is good"
                ElseIf iRandom = 14 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot hits the iron, bounces up and in!"
                ElseIf iRandom = 15 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a textbook jumper"
                ElseIf iRandom = 16 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it to fall"
                ElseIf iRandom = 17 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " got a great look there and knocked it down"
                ElseIf iRandom = 18 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " made it look easy there"
                ElseIf iRandom = 19 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " playing some sweet string music tonight"
                Else
                    sGamePBP = sGamePBP & "<br>" & "It's Good!"
                End If
                ' Jump shots share one label no matter which commentary line was picked.
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                        "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the shot </div>"

                ' Made2 rows are split four ways: with or without an assist, and then by distance
                ' band.
                If mWorking.PotentialAssistBy > 0 Then
                    ' The distance printed is drawn fresh from a band for each row and is not
                    ' stored anywhere. Positions up to 9 print 16 to 20 feet, so position 4 could
                    ' print "makes 18-foot jump shot".
                    If mWorking.BallPosition <= 9 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(16, 20) & "-foot jump shot (" &
                        mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                        ' Positions 10, 11 and 14 make up the middle band, 12 to 15 feet.
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(12, 15) & "-foot jump shot (" &
                        mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                        ' Positions 12, 13 and 15 are the closest band, 5 to 10 feet. A position
                        ' above 16 matches none of the three bands and gets no game-cast row.
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(5, 10) & "-foot jump shot (" &
                        mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                Else
                    ' The unassisted rows use the same three bands and the same random distances
                    ' as the assisted ones above.
                    If mWorking.BallPosition <= 9 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(16, 20) & "-foot jump shot</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(12, 15) & "-foot jump shot</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(5, 10) & "-foot jump shot</b>",
                        "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                End If
            End If
        ElseIf Situation = "Missed" Then

            ' Missed uses the 1-to-20 draw. Values 1 to 19 have their own lines, and 20 reaches
            ' the final Else.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " missed that one"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed that one badly"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the iron"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & "BRICK!"
            ElseIf iRandom = 5 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't find the mark"
            ElseIf iRandom = 6 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes up short"
            ElseIf iRandom = 7 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot rattles in and out"
            ElseIf iRandom = 8 Then
                sGamePBP = sGamePBP & "<br>" & "The shot is off the mark"
            ElseIf iRandom = 9 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " had a good look but couldn't convert"
            ElseIf iRandom = 10 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the glass and bounces away"
            ElseIf iRandom = 11 Then
                sGamePBP = sGamePBP & "<br>" & "The shot rattles out"
            ElseIf iRandom = 12 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was a little too strong on that one"
            ElseIf iRandom = 13 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits the iron and bounces off"
            ElseIf iRandom = 14 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " clangs one off the rim"
            ElseIf iRandom = 15 Then
                sGamePBP = sGamePBP & "<br>" & "No good. That one barely grazed the rim"
            ElseIf iRandom = 16 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't get the shot to fall"
            ElseIf iRandom = 17 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " didn't get a real good look at that one"
            ElseIf iRandom = 18 Then
                sGamePBP = sGamePBP & "<br>" & "I bet " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " wishes he could have that one back"
            ElseIf iRandom = 19 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a good look but can't get it to fall"
            Else
                sGamePBP = sGamePBP & "<br>" & "It's off the mark!"
            End If

            ' The miss label names the shooter in full, in his own team's colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot </div>"

            ' The miss row uses the same position bands as Made2, with one more band: positions 5
            ' and below are reported as three-point misses.
            If mWorking.BallPosition <= 5 Then  'Three
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses three point shot",
                        mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ElseIf mWorking.BallPosition <= 9 Then
                ' Positions 6 to 9 print a random 16-to-20-foot miss, drawn separately from
                ' anything shown earlier.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                         mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(16, 20) & "-foot jump shot",
                         mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                ' This band and the next match Made2's middle and close bands.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                         mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(12, 15) & "-foot jump shot",
                         mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                         mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(5, 10) & "-foot jump shot",
                         mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                ' Position 16, or any position not caught above, is reported as a miss at the rim.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                                         mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot at the rim",
                                         mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

        ElseIf Situation = "Blocked" Then

            ' A block uses the same crowd-sound rule as a steal: "cheer" when team 0 blocks, "ohh"
            ' otherwise.
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' intDefender is the slot of the blocking player and must be set before the call.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " with the block!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " got a piece of that shot!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & "The shot is rejected by " & mInGame(mWorking.Defenders, intDefender).PlayerName
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & "What a fantastic block by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " says get that stuff outta here!"
            End If

            ' The block label is built in the defending team's colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " blocks the shot </div>"

            ' The block is logged as a miss by the shooter under the offense's logo, with the
            ' blocker named in brackets. No separate block row is added.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot " &
                        "(" & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " blocks)",
                        mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "Blocked2" Then
            ' Blocked2 is a copy of Blocked that credits the block to intDefender2 instead, so the
            ' caller chooses which defender slot blocked by choosing the name.
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If

            ' Each variant matches the one in Blocked, but reads the second defender slot.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).PlayerName & " with the block!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " got a piece of that shot!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & "The shot is rejected by " & mInGame(mWorking.Defenders, intDefender2).PlayerName
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & "What a fantastic block by " & mInGame(mWorking.Defenders, intDefender2).PlayerName & "!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " says get that stuff outta here!"
            End If

            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender2).FirstName & " " & mInGame(mWorking.Defenders, intDefender2).LastName & " blocks the shot </div>"

            ' The row has the same shape as Blocked's, with the second defender named as the
            ' blocker.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot " &
                        "(" & mInGame(mWorking.Defenders, intDefender2).FirstName & " " & mInGame(mWorking.Defenders, intDefender2).LastName & " blocks)",
                        mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "DefRebound" Then

            ' For a defensive rebound, Possession and PlayerWithBall must already point to the
            ' rebounder's team and slot. The caller has to switch possession before calling.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the defensive rebound"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with the rebound"
            End If

            ' The rebound label is built in the rebounding team's colours.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the rebound </div>"

            ' The row is logged as a defensive rebound under the rebounding team's logo.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " defensive rebound",
                        mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        ElseIf Situation = "OffRebound" Then

            ' An offensive rebound keeps the same team in Possession. Only PlayerWithBall needs to
            ' name the rebounder.
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the offensive rebound"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with an offensive rebound"
            End If

            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the offensive rebound </div>"

            ' The offensive-rebound row has the same format, with "offensive rebound" as the event
            ' text.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                                mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " offensive rebound",
                                mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "TeamReb1" Then

            ' The three TeamReb situations have fixed sentences, with no random choice. Each sets
            ' the dead-ball picture and blows the whistle.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>")
            PlayGameSound("whistle")
            sGamePBP = sGamePBP & "<br>" & "The ball is knocked out of bounds by the offense"
            ' "Out of bounds - City ball" names mWorking.Possession, so possession must already
            ' belong to the team getting the ball. No game-cast row is added.
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).CityName & " ball </div>"

        ElseIf Situation = "TeamReb2" Then

            ' TeamReb2 reports a ball that went out with nobody named as touching it last.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>")
            PlayGameSound("whistle")
            sGamePBP = sGamePBP & "<br>" & "The ball bounces out of bounds"
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).CityName & " ball </div>"
        ElseIf Situation = "TeamReb3" Then

            ' TeamReb3 reports the defence knocking the ball out.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>")
            PlayGameSound("whistle")
            sGamePBP = sGamePBP & "<br>" & "The ball is knocked out of bounds by the defense"
            sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).CityName & " ball </div>"

        ElseIf Situation = "FBMake" Then

            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If iRandom <= 2 Then
                    iRandom = 4
                ElseIf iRandom = 3 Then
                    iRandom = 5
                End If
            Else
                If iRandom = 4 Then
                    iRandom = 1
                ElseIf iRandom = 5 Then
                    iRandom = 2
                End If
            End If
            ' The fast break puts the ball at position 16, the rim position. Any code that reads
            ' mWorking.BallPosition after this call sees that value.
            mWorking.BallPosition = 16
            If iRandom = 1 Then
                ' Dunk lines play "dunk" and layup lines play "layup".
                PlayGameSound("dunk")

                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " slams it home on the fast break!"

            ElseIf iRandom = 2 Then
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a thunderous dunk on the break!!"

            ElseIf iRandom = 3 Then
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & "WOW! What a jam on the break by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf iRandom = 4 Then
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " lays one in on the break"
            Else
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with an easy bucket on the fast break"
            End If
            ' After the remap, values of 3 or less are dunks and the rest are layups. That choice
            ' picks both the label and the unassisted game-cast row.
            If iRandom <= 3 Then
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk</b>",
                "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup</b>",
                "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            End If

            ' mWorking.FoulOnPlay adds an and-one foul after the basket. Both game-cast rows stay,
            ' but the foul label replaces the scoring label.
            If mWorking.FoulOnPlay Then

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>")
                PlayGameSound("whistle")
                ' intBack is the slot of the defender charged with the foul on the break. Its foul
                ' count is read as already recorded, like the other foul branches.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()

                ' This replaces the dunk or layup label built just above, so #labpbp ends up
                ' showing only the foul.
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                  "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"

                ' A second game-cast row is added for the personal foul, under the defending
                ' team's logo.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
                mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

        ElseIf Situation = "FBMiss" Then

            ' The "miss" sound plays before the remap, for both dunk and layup misses.
            PlayGameSound("miss")
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If iRandom <= 2 Then
                    iRandom = 4
                ElseIf iRandom = 3 Then
                    iRandom = 5
                End If
            Else
                If iRandom = 4 Then
                    iRandom = 1
                ElseIf iRandom = 5 Then
                    iRandom = 2
                End If
            End If
            ' A missed fast-break shot also moves the ball to position 16, the rim position.
            mWorking.BallPosition = 16
            If iRandom = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the breakaway dunk!!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " goes for a dunk on the break but misses!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & "Oh My! I can't believe " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed the wide open dunk on the break!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & "How embarassing, " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " had a wide open layup on the break and choked!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " blows a breakaway layup!"
            End If
            ' Values of 3 or less log a missed dunk, and the rest a missed layup.
            If iRandom <= 3 Then
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses dunk",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses layup",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

            ' A foul on a missed break uses the def_foul picture instead of and1, since no basket
            ' counted.
            If mWorking.FoulOnPlay Then

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>")
                PlayGameSound("whistle")
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()

                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                  "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"

                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
                mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

        ElseIf Situation = "FBMakewPass" Then

            ' FBMakewPass uses the same rating remap: a player rated below 2 only gets layup
            ' lines.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If iRandom <= 2 Then
                    iRandom = 4
                ElseIf iRandom = 3 Then
                    iRandom = 5
                End If
            Else
                If iRandom = 4 Then
                    iRandom = 1
                ElseIf iRandom = 5 Then
                    iRandom = 2
                End If
            End If
            ' The ball is moved to position 16, the same as on an unassisted break.
            mWorking.BallPosition = 16
            If iRandom = 1 Then
                PlayGameSound("dunk")
                ' PotentialAssistBy is the passer who started the break and PlayerWithBall the
                ' finisher. Both slots are read in most variants.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who throws down a jam!"
            ElseIf iRandom = 2 Then
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who slams it down on the break"
            ElseIf iRandom = 3 Then
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & "WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " for a jam on the break!"
            ElseIf iRandom = 4 Then
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " and lays it in on the break"
            Else
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who scores on the break"
            End If

            ' Here the assist is always credited, with no PotentialAssistBy > 0 check like the one
            ' in Made2 and Made3. The passer slot has to point at a real player.
            If iRandom <= 3 Then
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk (" &
                mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                       "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup (" &
                mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>",
                "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            End If

            ' The and-one handling matches FBMake: intBack is charged with the foul, and the foul
            ' label replaces the scoring label.
            If mWorking.FoulOnPlay Then

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>")
                PlayGameSound("whistle")
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()

                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                  "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"

                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
                mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

        ElseIf Situation = "FBMisswPass" Then

            ' FBMisswPass is the passed version of FBMiss: the miss sound, then the same remap by
            ' rating.
            PlayGameSound("miss")
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If iRandom <= 2 Then
                    iRandom = 4
                ElseIf iRandom = 3 Then
                    iRandom = 5
                End If
            Else
                If iRandom = 4 Then
                    iRandom = 1
                ElseIf iRandom = 5 Then
                    iRandom = 2
                End If
            End If
            ' The ball is moved to position 16, the same as in the other fast-break branches.
            mWorking.BallPosition = 16
            If iRandom = 1 Then
                ' Each variant names both the passer and the finisher who missed.
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " but he misses the easy score!"
            ElseIf iRandom = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who chokes on a wide open dunk!"
            ElseIf iRandom = 3 Then
                sGamePBP = sGamePBP & "<br>" & "WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " but he bricks the jam!!"
            ElseIf iRandom = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " but can't convert on the layup!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who misses the layup on the break!"
            End If
            ' The missed-shot rows do not name the passer, because no assist is recorded on a
            ' miss.
            If iRandom <= 3 Then
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses dunk",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) &
                "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">",
                mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses layup",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

            ' A foul on this miss uses the def_foul picture and the intBack slot, like FBMiss.
            If mWorking.FoulOnPlay Then

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>")
                PlayGameSound("whistle")
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()

                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                  "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"

                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">",
                mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul",
                mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

        ElseIf Situation = "PassStop" Then
            ' PassStop covers a pass stopped by the defence without a steal, split by ball
            ' position into a kicked ball or a deflection out of bounds.
            PlayGameSound("whistle")
            ' At positions 1, 6, 7, 10, 11, 14 and 15 the stop is treated as a kicked ball. All
            ' other positions take the out-of-bounds Else.
            If mWorking.BallPosition = 1 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or
                mWorking.BallPosition = 14 Or mWorking.BallPosition = 15 Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/kickedball.png'>")
                PlayGameSound("whistle")
                ' Variants 1 and 4 name a player: the intended receiver in variant 1, the passer
                ' in variant 4. The passer is also named in variant 2.
                If iRandom = 1 Then
                    sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was kicked by his defender."
                ElseIf iRandom = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "'s pass is kicked by the defense - it may be illegal but still effective at stopping the pass!"
                ElseIf iRandom = 3 Then
                    sGamePBP = sGamePBP & "<br>" & "The pass is stopped but it was off the defender's foot - a kicked ball"
                ElseIf iRandom = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass is off the defender's foot and whistled dead"
                Else
                    sGamePBP = sGamePBP & "<br>" & "The pass is knocked away...but the ref calls a kicked ball"
                End If
                ' A kicked ball raises a shot clock below 14 up to 14, but never past the time
                ' left in the game. With ShotClock 9, Minutes 0 and Seconds 11, the shot clock
                ' becomes 11; with Minutes 2 it becomes 14. A shot clock already at 14 or more is
                ' left alone.
                If mWorking.ShotClock < 14 Then
                    If mWorking.Minutes > 0 Then
                        mWorking.ShotClock = 14
                    Else
                        If mWorking.Seconds >= 14 Then
                            mWorking.ShotClock = 14
                        Else
                            ' In the last minute with under 14 seconds left, the shot clock is set
                            ' to match the game clock.
                            mWorking.ShotClock = mWorking.Seconds
                        End If
                    End If
                End If
                ' The kicked-ball label is built in the defending team's colours, because the
                ' defence stopped the pass.
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Pass kicked by defense - dead ball </div>"

            Else
                ' A deflection out of bounds sets the dead-ball picture and does not touch the
                ' shot clock.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>")
                PlayGameSound("whistle")
                ' Variants 1, 2 and 4 name a player from the offense; variants 3 and 5 name
                ' nobody.
                If iRandom = 1 Then
                    sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was knocked out of bounds"
                ElseIf iRandom = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " has his pass deflected out of bounds"
                ElseIf iRandom = 3 Then
                    sGamePBP = sGamePBP & "<br>" & "The pass goes out of bounds but the ref says it was last touched by the defense"
                ElseIf iRandom = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was deflected out of bounds"
                Else
                    sGamePBP = sGamePBP & "<br>" & "The pass was deflected out of bounds"
                End If
                ' Neither PassStop label nor its commentary adds a game-cast row.
                sPBPLabel = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) &
                    "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Pass deflected out of bounds </div>"
            End If
        End If

        ' The whole sGamePBP log, including every earlier line, is written to #pbptxt on each
        ' call, so the element always holds the full history.
        g_webUI.html("#pbptxt", sGamePBP)

        ' The label from this call replaces whatever #labpbp showed before.
        g_webUI.html("#labpbp", sPBPLabel)

    End Sub
End Class
