Imports ElectricUI
Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' Rebuilds both team box-score panels, first the visitor side (index 1 of mInGame and
    ''' mInGameStats) and then the home side (index 0). Each panel has a nine-column header row,
    ''' five player rows for slots 1 to 5, and a row of five energy bars. The energy bars are filled
    ''' afterwards by script calls, and only when FastForward is False.
    ''' </summary>
    Private Sub UpdateGameScreenStats()
        Dim sString As String
        ' The visitor panel is built as one HTML string and written into #visitorstats in a single
        ' call, so the grid is always replaced as a whole rather than patched cell by cell.
        sString = "<div class='gridlabels' style='margin-top:80px'>"
        ' Each header cell uses the same width as the matching data cell in the player loop (40px,
        ' 130px for the name, 60px for FG), so the header and the rows line up. A width changed in
        ' one place must be changed in the other.
        sString = sString & "<div class='ui nine column grid'>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>#</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:130px; height:20px'>"
        sString = sString & "<label>PLAYER</label>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>FLS</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>PTS</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>AST</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>REB</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>STL</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>BLK</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:60px; height:20px'>"
        sString = sString & "<center><label>FG</label></center>"
        sString = sString & "</div>"
        ' Only on-court slots 1 to 5 are rendered, and slot 0 of either side is never read here.
        ' The header has no row index, so each row simply continues the same grid after the nine
        ' header cells.
        For i = 1 To 5
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGame(1, i).JerseyNumber & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:130px; height:20px'>"
            ' Shows the first initial and the last name, e.g. "Kevin" and "Smith" give "K. Smith".
            ' Mid on an empty first name returns an empty string, which yields ". Smith".
            sString = sString & "<label>" & Trim(Mid(mInGame(1, i).FirstName, 1, 1)) & ". " & mInGame(1, i).LastName & "</label>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(1, i).Fouls & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(1, i).Points & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(1, i).Assists & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            ' In VB, + binds tighter than &, so the two rebound counts are added as numbers before
            ' concatenation. For example, ORebs 3 and DRebs 5 show "8", not "35".
            sString = sString & "<center><label>" & mInGameStats(1, i).ORebs + mInGameStats(1, i).DRebs & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(1, i).Steals & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(1, i).Blocks & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:60px; height:20px'>"
            ' Field goals show as made-attempted, e.g. FGM 7 and FGA 15 render "7-15".
            sString = sString & "<center><label>" & mInGameStats(1, i).FGM & "-" & mInGameStats(1, i).FGA & "</label></center>"
            sString = sString & "</div>"
        Next
        ' Closes the nine-column grid and then the gridlabels wrapper, in that order.
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<br><br><br>"
        ' Five energy bars follow, one per on-court slot, each labelled with that player's last
        ' name. The bars start empty and get their values from vbUpdateProgressV below.
        sString = sString & "<div class='ui five column grid'>"
        sString = sString & "<div class='ui column'>"
        ' The ids progressv1 to progressv5 map to slots 1 to 5, in the order of the arguments
        ' later passed to vbUpdateProgressV.
        sString = sString & "<div class='ui small indicating progress' id='progressv1'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 1).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressv2'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 2).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressv3'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 3).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressv4'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 4).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressv5'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 5).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        ' Appending "" to the string before the call turns any Nothing into an empty string.
        g_webUI.html("#visitorstats", sString & "", False)
        ' The home panel repeats the visitor markup exactly, reading side index 0, and goes into
        ' #homestats.
        sString = "<div class='gridlabels' style='margin-top:80px'>"
        sString = sString & "<div class='ui nine column grid'>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>#</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:130px; height:20px'>"
        sString = sString & "<label>PLAYER</label>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>FLS</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>PTS</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>AST</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>REB</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>STL</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
        sString = sString & "<center><label>BLK</label></center>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:60px; height:20px'>"
        sString = sString & "<center><label>FG</label></center>"
        sString = sString & "</div>"
        ' Same row layout as the visitor loop, with the same rebound sum and FG format, for home
        ' slots 1 to 5.
        For i = 1 To 5
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGame(0, i).JerseyNumber & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:130px; height:20px'>"
            sString = sString & "<label>" & Trim(Mid(mInGame(0, i).FirstName, 1, 1)) & ". " & mInGame(0, i).LastName & "</label>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).Fouls & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).Points & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).Assists & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).ORebs + mInGameStats(0, i).DRebs & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).Steals & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:40px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).Blocks & "</label></center>"
            sString = sString & "</div>"
            sString = sString & "<div class='ui column' style='width:60px; height:20px'>"
            sString = sString & "<center><label>" & mInGameStats(0, i).FGM & "-" & mInGameStats(0, i).FGA & "</label></center>"
            sString = sString & "</div>"
        Next
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<br><br><br>"
        sString = sString & "<div class='ui five column grid'>"
        sString = sString & "<div class='ui column'>"
        ' Home bars use the ids progressh1 to progressh5, which vbUpdateProgressH fills in slot
        ' order.
        sString = sString & "<div class='ui small indicating progress' id='progressh1'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 1).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressh2'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 2).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressh3'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 3).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressh4'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 4).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column'>"
        sString = sString & "<div class='ui small indicating progress' id='progressh5'>"
        sString = sString & "<div class='bar'></div>"
        sString = sString & "<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 5).LastName & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        ' Home markup is written after the visitor markup, and both are written before the energy
        ' bars are updated. The script calls below therefore find freshly created bar elements.
        g_webUI.html("#homestats", sString & "", False)
        ' During fast-forward the panels are still rebuilt, but the bar values are not pushed, so
        ' the bars stay at their freshly rendered state.
        If FastForward = False Then
            ' Int floors each current energy before AdjustEN converts it; for example, 72.9
            ' becomes 72. Each value is wrapped in single quotes, so the script receives five
            ' string arguments in slot order 1 to 5.
            g_webUI.executeJavaScript("vbUpdateProgressV('" & AdjustEN(Int(mInGame(1, 1).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(1, 2).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(1, 3).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(1, 4).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(1, 5).Rating_CurrentEnergy)) & "')")
            g_webUI.executeJavaScript("vbUpdateProgressH('" & AdjustEN(Int(mInGame(0, 1).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(0, 2).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(0, 3).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(0, 4).Rating_CurrentEnergy)) & "', '" & AdjustEN(Int(mInGame(0, 5).Rating_CurrentEnergy)) & "')")
        End If
    End Sub
    ''' <summary>
    ''' Shows a highlight popup for one player on the side given by iSide (0 is home, anything else
    ''' is visitor). The popup holds the player photo, an optional jersey overlay, the name in large
    ''' type and one caption chosen by sType.
    ''' </summary>
    Private Sub SpecialPopup(ByVal iSide As Integer, ByVal iPID As Integer, ByVal sType As String)
        ' Nothing is shown for GamePlayType 0 or 100, or when no player id is given (iPID 0).
        If GamePlayType = 0 Or GamePlayType = 100 Or iPID = 0 Then
            Exit Sub
        End If
        Dim iJerseys As Integer
        Dim sJersey As String
        Dim sString As String
        ' A jersey image is layered over the photo only when the photo is a "fac/" path or
        ' "default.png". Any other photo gets an empty jersey source.
        If PlayerList(iPID).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList(iPID).GetPhoto = "default.png" Then
            If PlayerList(iPID).TeamID > 0 Then
                ' The team's jersey is used only if a file with the team logo's name exists under
                ' the jerseys folder on disk. Otherwise the generic FA.png is used, which is also
                ' the choice for a player whose TeamID is not positive.
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(PlayerList(iPID).TeamID).GetLogoPath) = True Then
                    sJersey = "disk://graphics/players/jerseys/" & TeamList(PlayerList(iPID).TeamID).GetLogoPath
                Else
                    sJersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            ' An empty src leaves the jersey layer with no image, so only the photo shows.
            sJersey = ""
        End If
        ' Two columns: 35% for the stacked photo and jersey, 65% for the name and caption.
        sString = "<div class='ui two column grid' style='margin-top:80px'>"
        sString = sString & "<div class='ui column' style='width:35%; margin-top:-5px'>"
        sString = sString & "<div class='image'>"
        sString = sString & "<div class='parent'>"
        sString = sString & "<div class='imgPhoto'>"
        ' The photo and jersey layers share the same max size and left offset, so the jersey
        ' overlays the photo exactly.
        sString = sString & "<image src='disk://graphics/players/" & PlayerList(iPID).GetPhoto & "' style='max-width:231px; max-height:169px; margin-left:-30px;';>"
        sString = sString & "</div>"
        sString = sString & "<div class='imgJersey'>"
        sString = sString & "<image src='" & sJersey & "' style='max-width:231px; max-height:169px; margin-left:-30px'>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "</div>"
        sString = sString & "<div class='ui column' style='width:65%'>"
        ' First and last names are upper-cased. The zero-height span with a negative bottom margin
        ' pulls the last name up close under the first name.
        sString = sString & "<label style='font-family:Oswald; font-size:35px; color:white; margin-left:-15px'>" & UCase(PlayerList(iPID).GetFirstName) & "</label><span style='display:block;margin-bottom:-15px;'></span>"
        sString = sString & "<label style='font-family:Oswald; font-size:40px; color:white; margin-left:-15px'><b>" & UCase(PlayerList(iPID).GetLastName) & "</b></label><br>"
        ' Counts this season's 20-point games. The count starts at 1 to include tonight, then adds
        ' one for each entry in clsGameStatsList with 20 or more points.
        If sType = "20pointcheck" Then
            iJerseys = 1
            With PlayerList(iPID)
                Dim iGTP As Integer = .clsGameStatsList.Count
                ' Walks indexes 1 through Count of the player's game stats list.
                For i = 1 To iGTP
                    If .clsGameStatsList(i).Points >= 20 Then iJerseys += 1
                Next
            End With
            ' With no earlier 20-point game the count stays 1 and the "first" caption is shown.
            ' With two earlier ones it is 3, which gives "HAS SCORED 20+ 3 TIMES THIS YEAR".
            If iJerseys = 1 Then
                sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>FIRST 20 POINT OUTPUT THIS YEAR</label>"
            Else
                sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>HAS SCORED 20+ " & iJerseys & " TIMES THIS YEAR</label>"
            End If
        ElseIf sType = "30points" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>HAS SCORED 30 POINTS TONIGHT</label>"
        ElseIf sType = "40points" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>ON FIRE WITH 40 POINTS TONIGHT</label>"
        ElseIf sType = "50points" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>WITH AN AMAZING 50 POINTS TONIGHT</label>"
        ElseIf sType = "60points" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>WITH A JAW DROPPING 60 POINTS TONIGHT</label>"
        ElseIf sType = "70points" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>LEGENDARY 70 POINT PERFORMANCE</label>"
        ElseIf sType = "15rebounds" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>WITH AN IMPRESSIVE 15 REBOUND GAME</label>"
        ElseIf sType = "20rebounds" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>CLEANING THE GLASS WITH 20 REBOUNDS</label>"
        ElseIf sType = "25rebounds" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>IN BEAST MODE ON THE BOARDS WITH 25 TONIGHT</label>"
        ElseIf sType = "15assists" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>HAS DISHED OUT 15 ASSISTS TONIGHT</label>"
        ElseIf sType = "20assists" Then
            sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>AMAZING PASSING WITH 20 ASSISTS TONIGHT</label>"
        ElseIf sType = "tripledouble" Then
            ' Adds 1 to the stored TripleDoubles count so tonight's game is included. A stored 0
            ' gives 1 and the "first" caption; a stored 2 gives "HAS 3 TRIPLE DOUBLES THIS YEAR".
            iJerseys = PlayerList(iPID).TripleDoubles + 1
            If iJerseys = 1 Then
                sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>FIRST TRIPLE DOUBLE THIS YEAR</label>"
            Else
                sString = sString & "<label style='font-family:Oswald; font-size:22px; color:white'>HAS " & iJerseys & " TRIPLE DOUBLES THIS YEAR</label>"
            End If
        End If
        ' Closes the text column. The translucent 75px band below is pulled up by its negative top
        ' margin to sit behind the name area.
        sString = sString & "</div>"
        sString = sString & "<div style='width:100%; height:75px; background-color:rgba(255,255,255,0.2); margin-top:-93px'></div>"
        sString = sString & "</div>"
        ' Side 0 fills and shows the home popup, and any other value uses the visitor popup. The
        ' matching Showing flag is set to True here and is not cleared in this method.
        If iSide = 0 Then
            g_webUI.html("#homepopup", sString & "", False)
            g_webUI.executeJavaScript("vbHomePopupShow()")
            ShowingHomePopup = True
        Else
            g_webUI.html("#visitorpopup", sString & "", False)
            g_webUI.executeJavaScript("vbVisitorPopupShow()")
            ShowingAwayPopup = True
        End If
    End Sub
    ''' <summary>
    ''' Script-callable entry point. It reads iTeam from the JavaScript data object, converts it
    ''' with CInt and passes it to WorkRef. It always returns Nothing.
    ''' </summary>
    Public Function loadWorkRef(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        WorkRef(CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)))
        Return Nothing
    End Function
    ''' <summary>
    ''' Escapes text for use inside a single-quoted JavaScript string literal.
    ''' </summary>
    Private Function JsText(ByVal sText As String) As String
        ' Backslashes are doubled before apostrophes are escaped. Reversing the order would double
        ' the backslash just added for each apostrophe. Example: O'Neal becomes O\'Neal.
        Return Replace(Replace(sText, "\", "\\"), "'", "\'")
    End Function
    ''' <summary>
    ''' One attempt by a coach to work the referee for the team given by intTeam (0 is home,
    ''' otherwise visitor). It updates the shared mRef counters and favor, shows a toast with the
    ''' outcome unless fast-forwarding, and may set that team's pending technical flag in mWorking.
    ''' </summary>
    Private Sub WorkRef(ByRef intTeam As Integer)
        ' Working the referee does nothing when GamePlayType is 6.
        If GamePlayType = 6 Then Exit Sub
        ' A team already leading by 20 or more cannot work the referee. For example, home 90 and
        ' away 70 makes a home attempt return early, while an away attempt still proceeds.
        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then Exit Sub
        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then Exit Sub
        Dim iRoll As Integer
        Dim sString As String
        If intTeam = 0 Then
            ' Every 20th home attempt lowers the shared Tolerance by 5 and restarts the home
            ' count. This shrinks the ignore band for both teams, since both sides roll against
            ' the same Tolerance.
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 1
            If mRef.HomeTimesWorked = 20 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If
            ' The outcome depends on where the roll falls against Tolerance: above it is a warning
            ' (favor -1), below Int(Tolerance / 7) is a sympathetic hearing (favor +1), and
            ' anything between is ignored.
            iRoll = RandomRange(1, 100)
            ' Example with Tolerance 70: rolls above 70 warn the coach. Int(70 / 7) is 10, so
            ' rolls below 10 earn favor, and rolls from 10 through 70 are ignored.
            If iRoll > mRef.Tolerance Then
                mRef.HomeFavor = mRef.HomeFavor - 1
                sString = mTeam(0).TeamName & " - The referee warns the coach."
                If FastForward = False Then g_webUI.executeJavaScript("showToastbad('" & JsText(sString) & "')")
            ElseIf iRoll < Int(mRef.Tolerance / 7) Then
                mRef.HomeFavor = mRef.HomeFavor + 1
                sString = mTeam(0).TeamName & " - The referee considers the complaint."
                If FastForward = False Then g_webUI.executeJavaScript("showToastgood('" & JsText(sString) & "')")
            Else
                sString = mTeam(0).TeamName & " - The referee ignores the coach."
                If FastForward = False Then g_webUI.executeJavaScript("showToastmeh('" & JsText(sString) & "')")
            End If
            ' Home favor at -8 or lower sets the home technical flag, but only while the home
            ' technical count is 2 or less. The flag is only ever set here, never cleared.
            If mRef.HomeFavor <= -8 And mRef.HomeTechs <= 2 Then
                mWorking.HomeTech = True
            End If
        Else
            ' Visitor attempts use their own counter with the same every-20 rule and lower the
            ' same shared Tolerance.
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 1
            If mRef.VisitorTimesWorked = 20 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If
            ' The visitor roll runs up to 130 instead of 100, so more rolls land above Tolerance.
            ' With Tolerance 70, rolls 71 through 130 warn the coach, versus 71 through 100 for
            ' home.
            iRoll = RandomRange(1, 130)
            If iRoll > mRef.Tolerance Then
                mRef.VisitorFavor = mRef.VisitorFavor - 1
                sString = mTeam(1).TeamName & " - The referee warns the coach."
                If FastForward = False Then g_webUI.executeJavaScript("showToastbad('" & JsText(sString) & "')")
            ElseIf iRoll < Int(mRef.Tolerance / 7) Then
                mRef.VisitorFavor = mRef.VisitorFavor + 1
                sString = mTeam(1).TeamName & " - The referee considers the complaint."
                If FastForward = False Then g_webUI.executeJavaScript("showToastgood('" & JsText(sString) & "')")
            Else
                sString = mTeam(1).TeamName & " - The referee ignores the coach."
                If FastForward = False Then g_webUI.executeJavaScript("showToastmeh('" & JsText(sString) & "')")
            End If
            ' Same rule as home: visitor favor at -8 or lower with 2 or fewer visitor technicals
            ' sets the visitor technical flag.
            If mRef.VisitorFavor <= -8 And mRef.VisitorTechs <= 2 Then
                mWorking.VisitorTech = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' A player working the referee, with the same early exits as WorkRef. It uses a 25-attempt
    ''' Tolerance step, a 1 to 100 roll for both sides and a narrower Int(Tolerance / 10) favorable
    ''' band. It calls a technical directly at favor -10 or lower.
    ''' </summary>
    Private Sub WorkRefPlayer(ByRef intTeam As Integer, ByRef intPlayer As Integer)
        If GamePlayType = 6 Then Exit Sub
        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then Exit Sub
        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then Exit Sub
        Dim iRoll As Integer
        Dim sString As String
        Dim sSoundString As String
        If intTeam = 0 Then
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 1
            ' Player attempts feed the same HomeTimesWorked counter that WorkRef uses, but the
            ' drop only fires when the counter equals exactly 25. A counter that WorkRef has
            ' already taken past 20 and reset is simply counted up further here.
            If mRef.HomeTimesWorked = 25 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If
            ' Unlike WorkRef, the visitor branch below also rolls 1 to 100, so both sides face the
            ' same odds from players.
            iRoll = RandomRange(1, 100)
            If iRoll > mRef.Tolerance Then
                mRef.HomeFavor = mRef.HomeFavor - 1
                sString = mTeam(intTeam).TeamName & " - The referee warns " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then g_webUI.executeJavaScript("showToastbad('" & JsText(sString) & "')")
            ElseIf iRoll < Int(mRef.Tolerance / 10) Then
                mRef.HomeFavor = mRef.HomeFavor + 1
                sString = mTeam(intTeam).TeamName & " - The referee listens to " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then g_webUI.executeJavaScript("showToastgood('" & JsText(sString) & "')")
            Else
                sString = mTeam(intTeam).TeamName & " - The referee ignores " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then g_webUI.executeJavaScript("showToastmeh('" & JsText(sString) & "')")
            End If
            ' At home favor -10 or lower the technical is charged at once: the team flag is set,
            ' the player's Techs goes up by 1, a whistle plays, the tech image shows and a
            ' play-by-play line is added. None of this is held back by FastForward. Favor is not
            ' reset, so each later call that leaves favor at -10 or below charges another
            ' technical.
            If mRef.HomeFavor <= -10 Then
                mWorking.HomeTech = True
                ' The technical is recorded on the player in slot intPlayer of mInGameStats, the
                ' same slot whose name appears in the toast.
                mInGameStats(intTeam, intPlayer).Techs = mInGameStats(intTeam, intPlayer).Techs + 1
                sSoundString = "whistle"
                PlayGameSound(sSoundString)
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)
                ' sGamePBP accumulates the whole play-by-play log, so the full text is rewritten
                ' into #pbptxt each time a line is added.
                sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
                g_webUI.html("#pbptxt", sGamePBP & "", False)
                ' The label background is the team's PrimeColor, read as an OLE color integer and
                ' converted to an HTML color string, with the team logo and the player's name
                ' shown on it.
                g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(CInt(mTeam(intTeam).PrimeColor))) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(intTeam).LogoPath & "> Technical Foul - " & mInGame(intTeam, intPlayer).PlayerName & " </div>", False)
            End If
        Else
            ' Visitor player attempts use VisitorTimesWorked with the same exact-25 drop of the
            ' shared Tolerance.
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 1
            If mRef.VisitorTimesWorked = 25 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If
            ' Same 1 to 100 roll and the same three bands as the home branch, applied to
            ' VisitorFavor.
            iRoll = RandomRange(1, 100)
            If iRoll > mRef.Tolerance Then
                mRef.VisitorFavor = mRef.VisitorFavor - 1
                sString = mTeam(intTeam).TeamName & " - The referee warns " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then g_webUI.executeJavaScript("showToastbad('" & JsText(sString) & "')")
            ElseIf iRoll < Int(mRef.Tolerance / 10) Then
                mRef.VisitorFavor = mRef.VisitorFavor + 1
                sString = mTeam(intTeam).TeamName & " - The referee listens to " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then g_webUI.executeJavaScript("showToastgood('" & JsText(sString) & "')")
            Else
                sString = mTeam(intTeam).TeamName & " - The referee ignores " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then g_webUI.executeJavaScript("showToastmeh('" & JsText(sString) & "')")
            End If
            ' Visitor technical handling matches the home branch: flag, player Techs plus 1,
            ' whistle, image, a play-by-play line and the team-colored label. It fires on every
            ' call while VisitorFavor stays at -10 or lower.
            If mRef.VisitorFavor <= -10 Then
                mWorking.VisitorTech = True
                mInGameStats(intTeam, intPlayer).Techs = mInGameStats(intTeam, intPlayer).Techs + 1
                sSoundString = "whistle"
                PlayGameSound(sSoundString)
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)
                sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
                g_webUI.html("#pbptxt", sGamePBP & "", False)
                g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(CInt(mTeam(intTeam).PrimeColor))) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(intTeam).LogoPath & "> Technical Foul - " & mInGame(intTeam, intPlayer).PlayerName & " </div>", False)
            End If
        End If
    End Sub
End Class
