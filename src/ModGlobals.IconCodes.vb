' Turns player data and numeric scores into HTML fragments of icon markup: `<i>` elements with CSS
' class names, some wrapped in tooltip spans, which callers embed in pages. The flag and
' role-badge builders fetch one entry by id from the module-level collections PlayerList,
' NonPlayerList or RookieList. Every other function works only on its arguments. The star builders
' turn a rating of 1 to 10 into full and half stars. The greed, winner, playing-time and interest
' builders turn a score into one to five repeated icons in bands of 20. No function here writes to
' those collections, and each call builds and returns its own string, so the functions can be
' called in any order.
Option Explicit On
Option Strict On

Partial Module ModGlobals

    ''' <summary>
    ''' Reads the country number of one entry and returns the matching flag markup. iType picks the
    ''' collection: 1 reads PlayerList, 2 reads NonPlayerList, and any other value, including 0 or a
    ''' negative, falls through to RookieList. iID goes straight to Item, so it must be valid for
    ''' the chosen collection. The lookup runs before any mapping, so a bad id fails here rather
    ''' than giving an empty string.
    ''' </summary>
    Public Function GetFlagCode(ByVal iID As Integer, ByVal iType As Integer) As String
        Dim strOut As String
        ' Holds the country number read from whichever collection iType selects; the mapping below
        ' depends on this value alone.
        Dim iCountry As Integer

        If iType = 1 Then
            iCountry = PlayerList.Item(iID).Country
        ElseIf iType = 2 Then
            iCountry = NonPlayerList.Item(iID).Country
        Else
            iCountry = RookieList.Item(iID).Country
        End If

        ' Numbers 1 to 87 each map to one fixed class string, tested top to bottom, so the first
        ' match decides. A new country needs its own ElseIf using the same number that the entry's
        ' Country field holds.
        If iCountry = 1 Then
            strOut = "<i class='us flag'></i>"
        ElseIf iCountry = 2 Then
            strOut = "<i class='ba flag'></i>"
        ElseIf iCountry = 3 Then
            strOut = "<i class='be flag'></i>"
        ElseIf iCountry = 4 Then
            strOut = "<i class='bg flag'></i>"
        ElseIf iCountry = 5 Then
            strOut = "<i class='hr flag'></i>"
        ElseIf iCountry = 6 Then
            strOut = "<i class='ee flag'></i>"
        ElseIf iCountry = 7 Then
            strOut = "<i class='fr flag'></i>"
        ElseIf iCountry = 8 Then
            strOut = "<i class='de flag'></i>"
        ElseIf iCountry = 9 Then
            strOut = "<i class='gr flag'></i>"
        ElseIf iCountry = 10 Then
            strOut = "<i class='nl flag'></i>"
        ElseIf iCountry = 11 Then
            strOut = "<i class='il flag'></i>"
        ElseIf iCountry = 12 Then
            strOut = "<i class='it flag'></i>"
        ElseIf iCountry = 13 Then
            strOut = "<i class='lv flag'></i>"
        ElseIf iCountry = 14 Then
            strOut = "<i class='lt flag'></i>"
        ElseIf iCountry = 15 Then
            strOut = "<i class='pl flag'></i>"
        ElseIf iCountry = 16 Then
            strOut = "<i class='ru flag'></i>"
        ElseIf iCountry = 17 Then
            strOut = "<i class='rs flag'></i>"
        ElseIf iCountry = 18 Then
            strOut = "<i class='si flag'></i>"
        ElseIf iCountry = 19 Then
            strOut = "<i class='es flag'></i>"
        ElseIf iCountry = 20 Then
            strOut = "<i class='tr flag'></i>"
        ElseIf iCountry = 21 Then
            strOut = "<i class='cn flag'></i>"
        ElseIf iCountry = 22 Then
            strOut = "<i class='br flag'></i>"
        ElseIf iCountry = 23 Then
            strOut = "<i class='ar flag'></i>"
        ElseIf iCountry = 24 Then
            strOut = "<i class='au flag'></i>"
        ElseIf iCountry = 25 Then
            strOut = "<i class='cz flag'></i>"
        ElseIf iCountry = 26 Then
            strOut = "<i class='ca flag'></i>"
        ElseIf iCountry = 27 Then
            strOut = "<i class='sn flag'></i>"
        ElseIf iCountry = 28 Then
            strOut = "<i class='ph flag'></i>"
        ElseIf iCountry = 29 Then
            strOut = "<i class='sd flag'></i>"
        ElseIf iCountry = 30 Then
            strOut = "<i class='pr flag'></i>"
        ElseIf iCountry = 31 Then
            ' This entry puts two classes before "flag", unlike the single two-letter class of the
            ' others; both must be kept if the string is edited.
            strOut = "<i class='gb eng flag'></i>"
        ElseIf iCountry = 32 Then
            strOut = "<i class='cd flag'></i>"
        ElseIf iCountry = 33 Then
            strOut = "<i class='ir flag'></i>"
        ElseIf iCountry = 34 Then
            strOut = "<i class='dk flag'></i>"
        ElseIf iCountry = 35 Then
            strOut = "<i class='cm flag'></i>"
        ElseIf iCountry = 36 Then
            strOut = "<i class='mx flag'></i>"
        ElseIf iCountry = 37 Then
            strOut = "<i class='nz flag'></i>"
        ElseIf iCountry = 38 Then
            strOut = "<i class='ch flag'></i>"
        ElseIf iCountry = 39 Then
            strOut = "<i class='fi flag'></i>"
        ElseIf iCountry = 40 Then
            strOut = "<i class='ht flag'></i>"
        ElseIf iCountry = 41 Then
            strOut = "<i class='do flag'></i>"
        ElseIf iCountry = 42 Then
            strOut = "<i class='ua flag'></i>"
        ElseIf iCountry = 43 Then
            strOut = "<i class='tz flag'></i>"
        ElseIf iCountry = 44 Then
            strOut = "<i class='se flag'></i>"
        ElseIf iCountry = 45 Then
            strOut = "<i class='ng flag'></i>"
        ElseIf iCountry = 46 Then
            strOut = "<i class='jp flag'></i>"
        ElseIf iCountry = 47 Then
            strOut = "<i class='by flag'></i>"
        ElseIf iCountry = 48 Then
            strOut = "<i class='ve flag'></i>"
        ElseIf iCountry = 49 Then
            strOut = "<i class='jm flag'></i>"
        ElseIf iCountry = 50 Then
            strOut = "<i class='cv flag'></i>"
        ElseIf iCountry = 51 Then
            strOut = "<i class='tn flag'></i>"
        ElseIf iCountry = 52 Then
            strOut = "<i class='in flag'></i>"
        ElseIf iCountry = 53 Then
            strOut = "<i class='mk flag'></i>"
        ElseIf iCountry = 54 Then
            strOut = "<i class='me flag'></i>"
        ElseIf iCountry = 55 Then
            strOut = "<i class='gh flag'></i>"
        ElseIf iCountry = 56 Then
            strOut = "<i class='bs flag'></i>"
        ElseIf iCountry = 57 Then
            strOut = "<i class='ml flag'></i>"
        ElseIf iCountry = 58 Then
            strOut = "<i class='at flag'></i>"
        ElseIf iCountry = 59 Then
            strOut = "<i class='eg flag'></i>"
        ElseIf iCountry = 60 Then
            strOut = "<i class='uy flag'></i>"
        ElseIf iCountry = 61 Then
            strOut = "<i class='pa flag'></i>"
        ElseIf iCountry = 62 Then
            strOut = "<i class='cu flag'></i>"
        ElseIf iCountry = 63 Then
            strOut = "<i class='no flag'></i>"
        ElseIf iCountry = 64 Then
            strOut = "<i class='ie flag'></i>"
        ElseIf iCountry = 65 Then
            strOut = "<i class='tt flag'></i>"
        ElseIf iCountry = 66 Then
            strOut = "<i class='hu flag'></i>"
        ElseIf iCountry = 67 Then
            strOut = "<i class='ma flag'></i>"
        ElseIf iCountry = 68 Then
            strOut = "<i class='mq flag'></i>"
        ElseIf iCountry = 69 Then
            strOut = "<i class='vc flag'></i>"
        ElseIf iCountry = 70 Then
            strOut = "<i class='gp flag'></i>"
        ElseIf iCountry = 71 Then
            strOut = "<i class='ro flag'></i>"
        ElseIf iCountry = 72 Then
            strOut = "<i class='is flag'></i>"
        ElseIf iCountry = 73 Then
            strOut = "<i class='vi flag'></i>"
        ElseIf iCountry = 74 Then
            strOut = "<i class='gy flag'></i>"
        ElseIf iCountry = 75 Then
            strOut = "<i class='lu flag'></i>"
        ElseIf iCountry = 76 Then
            strOut = "<i class='lb flag'></i>"
        ElseIf iCountry = 77 Then
            strOut = "<i class='ga flag'></i>"
        ElseIf iCountry = 78 Then
            strOut = "<i class='za flag'></i>"
        ElseIf iCountry = 79 Then
            strOut = "<i class='ge flag'></i>"
        ElseIf iCountry = 80 Then
            strOut = "<i class='kr flag'></i>"
        ElseIf iCountry = 81 Then
            strOut = "<i class='cy flag'></i>"
        ElseIf iCountry = 82 Then
            ' Number 82 gives an empty string, so an entry with this country renders no flag, the
            ' same as a number outside 1 to 87.
            strOut = ""
        ElseIf iCountry = 83 Then
            strOut = "<i class='ao flag'></i>"
        ElseIf iCountry = 84 Then
            strOut = "<i class='gn flag'></i>"
        ElseIf iCountry = 85 Then
            strOut = "<i class='co flag'></i>"
        ElseIf iCountry = 86 Then
            strOut = "<i class='ag flag'></i>"
        ElseIf iCountry = 87 Then
            strOut = "<i class='uz flag'></i>"
        Else
            ' Any number not matched above, including 0 and negatives, gives an empty string
            ' rather than an error, so callers can concatenate the result without checking it.
            strOut = ""
        End If

        ' Assigning to the function name sets the return value; the function then ends normally at
        ' End Function.
        GetFlagCode = strOut
    End Function

    ''' <summary>
    ''' Builds the row of eight role badges for PlayerList entry iID in one of four layouts chosen
    ''' by sFromLocation. The first three layouts apply the same eight tests in the same order; only
    ''' the markup around each result differs. An sFromLocation matching none of the four strings
    ''' returns an empty string. sColor is used only by the "playercard" layout.
    ''' </summary>
    Public Function GetTypeCode(ByVal iID As Integer, ByVal sFromLocation As String, ByVal sColor As String) As String
        ' Starts empty, so both an unmatched sFromLocation and a "roster" player who earns no
        ' badge return "".
        Dim strOut As String = ""
        ' The "roster" layout emits only the badges earned, as tooltip-wrapped icons with no grid
        ' around them, so the result holds anywhere from zero to eight icons.
        If sFromLocation = "roster" Then
            With PlayerList.Item(iID)
                ' Each getter call in this method passes 1. The same tests are repeated in three
                ' layouts, so a change to a threshold or argument must be made in all three to
                ' keep them in agreement.
                If .GetScoring(1) >= 85 Then
                    strOut += "<span data-tooltip='Bucket Getter' data-position='bottom right' data-inverted=''><i class='fill icon'></i></span>"
                End If
                ' VB's / is floating-point division, so the average is not truncated. Field-goal
                ' values 38 and 41 average 39.5 and fail, while 38 and 42 average exactly 40 and
                ' pass, provided the two location values sum to at least 60. VB's And does not
                ' short-circuit, so all four getters run even when the first test already fails.
                If ((.GetFG_ATB(1) + .GetFG_COR(1)) / 2 >= 40) And (.GetLocATB(1) + .GetLocCorner(1) >= 60) Then
                    strOut += "<span data-tooltip='Sharpshooter' data-position='bottom right' data-inverted=''><i class='crosshairs icon'></i></span>"
                End If
                ' The two drive preferences are summed, not averaged, so 12 and 8 together reach
                ' 20 though neither would alone.
                If (.GetPrefDriveKick(1) + .GetPrefDriveShot(1)) >= 20 Then
                    strOut += "<span data-tooltip='Attacker' data-position='bottom right' data-inverted=''><i class='bolt icon'></i></span>"
                End If
                ' Needs a post-up preference of 25 and a scoring value of 70. This scoring bar is
                ' lower than the 85 for the first badge, so one player can earn both.
                If (.GetPrefPostUp(1) >= 25) And (.GetScoring(1) >= 70) Then
                    strOut += "<span data-tooltip='Paint Dominator' data-position='bottom right' data-inverted=''><i class='paint roller icon'></i></span>"
                End If
                ' Both values must reach 80: handling 90 with passing 79 does not qualify.
                If (.GetHandling(1) >= 80) And (.GetPassing(1) >= 80) Then
                    strOut += "<span data-tooltip='Ball Magician' data-position='bottom right' data-inverted=''><i class='hat wizard icon'></i></span>"
                End If
                ' Reuses Passing with a lower bar of 75 and adds the pass preference. A player
                ' with handling 80, passing 80 and pass preference 70 therefore earns both this
                ' badge and the one above.
                If (.GetPrefPass(1) >= 70) And (.GetPassing(1) >= 75) Then
                    strOut += "<span data-tooltip='Playmaker' data-position='bottom right' data-inverted=''><i class='magic icon'></i></span>"
                End If
                ' Qualifies with either value at 85, or with both at 80 or more. Defender 82 with
                ' Steal 81 passes through the third clause, while Defender 84 with Steal 79 fails
                ' all three. Or does not short-circuit either, so each getter here is called
                ' twice.
                If .GetDefender(1) >= 85 Or .GetSteal(1) >= 85 Or (.GetDefender(1) >= 80 And .GetSteal(1) >= 80) Then
                    strOut += "<span data-tooltip='Defender' data-position='bottom right' data-inverted=''><i class='shield icon'></i></span>"
                End If
                ' Applies the same three-way rule as the defender badge, using the averaged
                ' rebound values and Block. OReb 78 and DReb 84 average 81, which passes together
                ' with Block 80. OReb 90 and DReb 79 average 84.5, which falls short of 85 unless
                ' Block reaches 85, or Block is 80 or more since 84.5 clears the averaged 80.
                If ((.GetOReb(1) + .GetDReb(1)) / 2 >= 85) Or (.GetBlock(1) >= 85) Or ((.GetOReb(1) + .GetDReb(1)) / 2 >= 80 And .GetBlock(1) >= 80) Then
                    strOut += "<span data-tooltip='Clean Up' data-position='bottom right' data-inverted=''><i class='broom icon'></i></span>"
                End If
            End With
        ElseIf sFromLocation = "playercard" Then

            ' The "playercard" layout always emits all eight cells in the "roster" order. An
            ' earned badge is drawn large in sColor with a grey text shadow; an unearned one is a
            ' grey icon at 30% opacity. The grid therefore keeps a fixed shape whatever the
            ' player's ratings.
            With PlayerList.Item(iID)
                ' The grid is declared four columns wide but receives eight column cells, so they
                ' wrap into two rows of four.
                strOut = "<div class='ui four column grid'>"
                strOut += "<div class='ui column'>"
                If .GetScoring(1) >= 85 Then
                    ' sColor is concatenated into the style attribute unchanged, so the caller
                    ' must pass a value that is valid as a CSS color, such as a hex code or a
                    ' colour name.
                    strOut += "<span data-tooltip='Bucket Getter' data-position='bottom right' data-inverted=''><i class='fill large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    ' The unearned icon has no tooltip span, so hovering it shows nothing; only
                    ' earned badges carry their name.
                    strOut += "<i class='fill large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If ((.GetFG_ATB(1) + .GetFG_COR(1)) / 2 >= 40) And (.GetLocATB(1) + .GetLocCorner(1) >= 60) Then
                    strOut += "<span data-tooltip='Sharpshooter' data-position='bottom right' data-inverted=''><i class='crosshairs large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='crosshairs large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetPrefDriveKick(1) + .GetPrefDriveShot(1)) >= 20 Then
                    strOut += "<span data-tooltip='Attacker' data-position='bottom right' data-inverted=''><i class='bolt large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='bolt large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetPrefPostUp(1) >= 25) And (.GetScoring(1) >= 70) Then
                    strOut += "<span data-tooltip='Paint Dominator' data-position='bottom right' data-inverted=''><i class='paint roller large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='paint roller large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetHandling(1) >= 80) And (.GetPassing(1) >= 80) Then
                    strOut += "<span data-tooltip='Ball Magician' data-position='bottom right' data-inverted=''><i class='hat wizard large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='hat wizard large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetPrefPass(1) >= 70) And (.GetPassing(1) >= 75) Then
                    strOut += "<span data-tooltip='Playmaker' data-position='bottom right' data-inverted=''><i class='magic large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='magic large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If .GetDefender(1) >= 85 Or .GetSteal(1) >= 85 Or (.GetDefender(1) >= 80 And .GetSteal(1) >= 80) Then
                    strOut += "<span data-tooltip='Defender' data-position='bottom right' data-inverted=''><i class='shield large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='shield large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If ((.GetOReb(1) + .GetDReb(1)) / 2 >= 85) Or (.GetBlock(1) >= 85) Or ((.GetOReb(1) + .GetDReb(1)) / 2 >= 80 And .GetBlock(1) >= 80) Then
                    strOut += "<span data-tooltip='Clean Up' data-position='bottom right' data-inverted=''><i class='broom large icon' style='color:" + sColor + "; text-shadow: 0 0 4px #999'></i></span>"
                Else
                    strOut += "<i class='broom large grey icon' style='opacity:0.3'></i>"
                End If
                ' Closes the eighth cell and then the grid opened at the top of this layout.
                ' Adding or removing a badge cell must keep the open and close tags paired.
                strOut += "</div></div>"
            End With
        ElseIf sFromLocation = "rookiecard" Then

            ' The "rookiecard" layout applies the same tests inside an eight-column grid, so all
            ' badges sit in one row. Earned badges use the fixed orange colour class instead of
            ' sColor.
            With PlayerList.Item(iID)
                strOut = "<div class='ui eight column grid'>"
                strOut += "<div class='ui column'>"
                If .GetScoring(1) >= 85 Then
                    ' Earned icons here carry no inline style or shadow, so sColor has no effect
                    ' on this layout.
                    strOut += "<span data-tooltip='Bucket Getter' data-position='bottom right' data-inverted=''><i class='fill large orange icon'></i></span>"
                Else
                    strOut += "<i class='fill large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If ((.GetFG_ATB(1) + .GetFG_COR(1)) / 2 >= 40) And (.GetLocATB(1) + .GetLocCorner(1) >= 60) Then
                    strOut += "<span data-tooltip='Sharpshooter' data-position='bottom right' data-inverted=''><i class='crosshairs large orange icon'></i></span>"
                Else
                    strOut += "<i class='crosshairs large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetPrefDriveKick(1) + .GetPrefDriveShot(1)) >= 20 Then
                    strOut += "<span data-tooltip='Attacker' data-position='bottom right' data-inverted=''><i class='bolt large orange icon'></i></span>"
                Else
                    strOut += "<i class='bolt large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetPrefPostUp(1) >= 25) And (.GetScoring(1) >= 70) Then
                    strOut += "<span data-tooltip='Paint Dominator' data-position='bottom right' data-inverted=''><i class='paint roller large orange icon'></i></span>"
                Else
                    strOut += "<i class='paint roller large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetHandling(1) >= 80) And (.GetPassing(1) >= 80) Then
                    strOut += "<span data-tooltip='Ball Magician' data-position='bottom right' data-inverted=''><i class='hat wizard large orange icon'></i></span>"
                Else
                    strOut += "<i class='hat wizard large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If (.GetPrefPass(1) >= 70) And (.GetPassing(1) >= 75) Then
                    strOut += "<span data-tooltip='Playmaker' data-position='bottom right' data-inverted=''><i class='magic large orange icon'></i></span>"
                Else
                    strOut += "<i class='magic large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If .GetDefender(1) >= 85 Or .GetSteal(1) >= 85 Or (.GetDefender(1) >= 80 And .GetSteal(1) >= 80) Then
                    strOut += "<span data-tooltip='Defender' data-position='bottom right' data-inverted=''><i class='shield large orange icon'></i></span>"
                Else
                    strOut += "<i class='shield large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                If ((.GetOReb(1) + .GetDReb(1)) / 2 >= 85) Or (.GetBlock(1) >= 85) Or ((.GetOReb(1) + .GetDReb(1)) / 2 >= 80 And .GetBlock(1) >= 80) Then
                    strOut += "<span data-tooltip='Clean Up' data-position='bottom right' data-inverted=''><i class='broom large orange icon'></i></span>"
                Else
                    strOut += "<i class='broom large grey icon' style='opacity:0.3'></i>"
                End If
                strOut += "</div></div>"
            End With
        ElseIf sFromLocation = "rookiecard_none" Then

            ' "rookiecard_none" draws all eight badges as placeholders without reading any rating,
            ' so its output is the same for every iID. The With still evaluates
            ' PlayerList.Item(iID) once, so iID must still be valid for that collection.
            With PlayerList.Item(iID)
                strOut = "<div class='ui eight column grid'>"
                strOut += "<div class='ui column'>"
                ' Placeholders use opacity 0.1, against 0.3 for unearned badges in the other
                ' grids, so this row looks fainter than a row of unearned badges.
                strOut += "<i class='fill large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='crosshairs large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='bolt large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='paint roller large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='hat wizard large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='magic large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='shield large grey icon' style='opacity:0.1'></i>"
                strOut += "</div>"
                strOut += "<div class='ui column'>"
                strOut += "<i class='broom large grey icon' style='opacity:0.1'></i>"
                strOut += "</div></div>"
            End With
        End If

        ' Only "roster" can return markup without a grid wrapper; the other three layouts always
        ' return a complete eight-cell grid.
        Return strOut
    End Function

    ''' <summary>
    ''' Draws a star bar from two counts. Positions 1 to iCurrent are white, positions after that up
    ''' to iPotential are yellow, and any remaining positions up to five are dark. iPotential is
    ''' therefore a position on the bar, not a number of extra stars.
    ''' </summary>
    Public Function GetRCRatingStarCode(ByVal iCurrent As Integer, ByVal iPotential As Integer) As String
        Dim strOut As String = ""
        Dim I As Integer
        ' iCtr holds the 1-based position of the next star and carries over from loop to loop, so
        ' each loop starts where the previous one stopped.
        Dim iCtr As Integer = 1
        For I = 1 To iCurrent
            strOut += "<i class='star white icon'></i>"
            iCtr += 1
        Next I
        ' With iCurrent 2 and iPotential 4, the first loop leaves iCtr at 3, so this loop draws
        ' stars 3 and 4 in yellow and leaves iCtr at 5. When iPotential is not above iCurrent,
        ' this loop runs zero times.
        For I = iCtr To iPotential
            strOut += "<i class='star yellow icon'></i>"
            iCtr += 1
        Next I
        ' Pads the bar to five. In the example above one dark star is added at position 5, giving
        ' five in all. If iCurrent or iPotential exceeds 5, no padding is added and the bar holds
        ' more than five stars. An iCurrent of 0 or less draws no white stars.
        If iCtr <= 5 Then
            For I = iCtr To 5
                strOut += "<i class='star icon' style='color:#333333'></i>"
            Next I
        End If
        Return strOut
    End Function

    ''' <summary>
    ''' Turns a rating of 1 to 10 into half-star steps. The number of full stars is the rating
    ''' divided by two, rounded down, and an odd rating adds one half star, so 7 gives three full
    ''' stars and a half. No empty placeholder stars are drawn, so the result grows wider with the
    ''' rating. Any value outside 1 to 10 returns an empty string.
    ''' </summary>
    Public Function GetRatingStarCode(ByVal iRating As Integer) As String
        If iRating = 10 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 9 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 8 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 7 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 6 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 5 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 4 Then
            Return "<i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 3 Then
            Return "<i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 2 Then
            Return "<i class='star yellow icon'></i>"
        ElseIf iRating = 1 Then
            Return "<i class='star half yellow icon'></i>"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Uses the same mapping as GetRatingStarCode with the small size class on every star. A change
    ''' to the steps must be repeated in each of the five star functions that share this rating
    ''' scale.
    ''' </summary>
    Public Function GetRatingSmallStarCode(ByVal iRating As Integer) As String
        If iRating = 10 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 9 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 8 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 7 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 6 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 5 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 4 Then
            Return "<i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 3 Then
            Return "<i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 2 Then
            Return "<i class='star yellow small icon'></i>"
        ElseIf iRating = 1 Then
            Return "<i class='star half yellow small icon'></i>"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Uses the same mapping as GetRatingStarCode with the tiny size class; for example, 4 gives
    ''' two full tiny stars and 1 gives a single half star.
    ''' </summary>
    Public Function GetRatingTinyStarCode(ByVal iRating As Integer) As String
        If iRating = 10 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 9 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 8 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 7 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 6 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 5 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 4 Then
            Return "<i class='star yellow tiny icon'></i><i class='star yellow tiny icon'></i>"
        ElseIf iRating = 3 Then
            Return "<i class='star yellow tiny icon'></i><i class='star half yellow tiny icon'></i>"
        ElseIf iRating = 2 Then
            Return "<i class='star yellow tiny icon'></i>"
        ElseIf iRating = 1 Then
            Return "<i class='star half yellow tiny icon'></i>"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Uses the same half-star mapping as GetRatingStarCode, drawn with the big size class and
    ''' coloured by an inline style instead of a colour class. sColor is placed unchanged into every
    ''' star's style attribute, so it must be valid as a CSS colour value. A rating of 0 or less, or
    ''' above 10, returns "".
    ''' </summary>
    Public Function GetPCRatingStarCode(ByVal iRating As Integer, ByVal sColor As String) As String
        If iRating = 10 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 9 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star half big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 8 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 7 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star half big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 6 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 5 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i><i class='star half big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 4 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 3 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i><i class='star half big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 2 Then
            Return "<i class='star big icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 1 Then
            Return "<i class='star half big icon' style='color:" + sColor + "'></i>"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Uses the same mapping and colouring as GetPCRatingStarCode with no size class, so the stars
    ''' render at the default icon size. Some half-star class strings hold a double space, which a
    ''' class attribute treats the same as a single space.
    ''' </summary>
    Public Function GetPCRatingStarCodeMed(ByVal iRating As Integer, ByVal sColor As String) As String
        If iRating = 10 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 9 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star half  icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 8 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 7 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star half icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 6 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 5 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i><i class='star half icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 4 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 3 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i><i class='star half icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 2 Then
            Return "<i class='star icon' style='color:" + sColor + "'></i>"
        ElseIf iRating = 1 Then
            Return "<i class='star half  icon' style='color:" + sColor + "'></i>"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Turns a score into one to five green dollar icons in bands of 20: 80 and up gives five, 60
    ''' to 79 four, 40 to 59 three, 20 to 39 two, and anything lower, including 0 and negatives,
    ''' one. The result is never empty, scores above 100 still give five, and 59 gives three.
    ''' </summary>
    Public Function GetGreedCode(ByVal iRating As Integer) As String
        If iRating >= 80 Then
            Return "<i class='dollar sign green icon'></i><i class='dollar sign green icon'></i><i class='dollar sign green icon'></i><i class='dollar sign green icon'></i><i class='dollar sign green icon'></i>"
        ElseIf iRating >= 60 Then
            Return "<i class='dollar sign green icon'></i><i class='dollar sign green icon'></i><i class='dollar sign green icon'></i><i class='dollar sign green icon'></i>"
        ElseIf iRating >= 40 Then
            Return "<i class='dollar sign green icon'></i><i class='dollar sign green icon'></i><i class='dollar sign green icon'></i>"
        ElseIf iRating >= 20 Then
            Return "<i class='dollar sign green icon'></i><i class='dollar sign green icon'></i>"
        Else
            Return "<i class='dollar sign green icon'></i>"
        End If
    End Function

    ''' <summary>
    ''' Uses the same five bands as GetGreedCode with a yellow trophy icon. The four band functions
    ''' share the edges 20, 40, 60 and 80, so a change to one set of edges should be repeated in the
    ''' others to keep the icon rows consistent.
    ''' </summary>
    Public Function GetWinnerCode(ByVal iRating As Integer) As String
        If iRating >= 80 Then
            Return "<i class='trophy yellow icon'></i><i class='trophy yellow icon'></i><i class='trophy yellow icon'></i><i class='trophy yellow icon'></i><i class='trophy yellow icon'></i>"
        ElseIf iRating >= 60 Then
            Return "<i class='trophy yellow icon'></i><i class='trophy yellow icon'></i><i class='trophy yellow icon'></i><i class='trophy yellow icon'></i>"
        ElseIf iRating >= 40 Then
            Return "<i class='trophy yellow icon'></i><i class='trophy yellow icon'></i><i class='trophy yellow icon'></i>"
        ElseIf iRating >= 20 Then
            Return "<i class='trophy yellow icon'></i><i class='trophy yellow icon'></i>"
        Else
            Return "<i class='trophy yellow icon'></i>"
        End If
    End Function

    ''' <summary>
    ''' Uses the same bands with a clock icon that carries no colour class; 20 gives two clocks and
    ''' 19 gives one.
    ''' </summary>
    Public Function GetPTCode(ByVal iRating As Integer) As String
        If iRating >= 80 Then
            Return "<i class='clock icon'></i><i class='clock icon'></i><i class='clock icon'></i><i class='clock icon'></i><i class='clock icon'></i>"
        ElseIf iRating >= 60 Then
            Return "<i class='clock icon'></i><i class='clock icon'></i><i class='clock icon'></i><i class='clock icon'></i>"
        ElseIf iRating >= 40 Then
            Return "<i class='clock icon'></i><i class='clock icon'></i><i class='clock icon'></i>"
        ElseIf iRating >= 20 Then
            Return "<i class='clock icon'></i><i class='clock icon'></i>"
        Else
            Return "<i class='clock icon'></i>"
        End If
    End Function

    ''' <summary>
    ''' Uses the same bands with an orange basketball icon. The checks run from the highest band
    ''' down, so the first threshold met decides: 80 returns five icons before the lower tests are
    ''' reached.
    ''' </summary>
    Public Function GetInterestCode(ByVal iRating As Integer) As String
        If iRating >= 80 Then
            Return "<i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i>"
        ElseIf iRating >= 60 Then
            Return "<i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i>"
        ElseIf iRating >= 40 Then
            Return "<i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i>"
        ElseIf iRating >= 20 Then
            Return "<i class='basketball ball orange icon'></i><i class='basketball ball orange icon'></i>"
        Else
            Return "<i class='basketball ball orange icon'></i>"
        End If
    End Function

End Module
