' Builds the draft lottery screen: a title bar, a layout of podiums, team logos and faded
' envelopes that depends on the league's team count, and a four-column list of pick labels.
' OnLoadEnd first calls SortTeams and SetupPingPongBalls, then reads the class-level arrays
' sDraftOrder, sUpdatedOrder and sTeamLabel, using each stored team value as the key into TeamList
' to get logos, colors and abbreviations. The team-count branch sets iMaxDraws, which is shared
' class state: it fixes how many podiums and logos are drawn and also caps how many pick labels
' the second loop emits. Both blocks of markup are built as plain strings and pushed into the
' #podiums and #odds elements through the WebUI object passed in.
Imports RALROLIX.ModGlobals
Imports ElectricUI

Partial Public Class lottery
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Runs once the page has finished loading and renders the whole lottery view in two passes:
    ''' absolutely positioned images go to #podiums, then the pick list goes to #odds. The first
    ''' pass must finish before the second, because the second reads iMaxDraws as set by the
    ''' team-count branch. Neither query-string parameters nor return values are used; every input
    ''' comes from League, TeamList and the class-level arrays.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" + League.GetLeagueLogoPath(1) + "> " + League.GetLeagueName(1) + " Lottery")

        ' Both calls happen before any markup is built. Whatever they change in class state is
        ' therefore in place by the time sDraftOrder, sUpdatedOrder and sTeamLabel are read below.
        ' Moving them after the HTML building would render values from before those calls ran.
        SortTeams()
        SetupPingPongBalls()

        ' i counts pick numbers 1 to 16 in the label loop, and s holds the HTML color string for
        ' the current label's background.
        Dim i As System.Int32
        Dim s As String
        Dim sHTML As String

        sHTML = ""

        ' Each supported team count gets its own fixed layout, with a podium image for every draw
        ' and a faded envelope for every unused slot. In every branch, podiums plus envelopes
        ' total 16: 16+0, 14+2, 13+3, 11+5, 9+7, 8+8, 7+9, 6+10 and 4+12. For any team count not
        ' listed, no branch matches, sHTML stays empty, #podiums receives no images and iMaxDraws
        ' is left unchanged by this method.
        If League.NumTeams = 32 Then

            ' With 32 teams all 16 podium slots are used, so iMaxDraws is at its largest and no
            ' envelopes are drawn.
            iMaxDraws = 16

            ' The upper podium row sits at top 433px. It has two groups of four spaced 125px
            ' apart: lefts 752, 877, 1002 and 1127 on one side, and 1415, 1540, 1665 and 1790 on
            ' the other.
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 752px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 877px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1002px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1127px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1415px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1540px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1665px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1790px'>"

            ' The lower podium row sits at top 659px. Its left group is shifted 25px further left
            ' (727 instead of 752) and its right group 25px further right (1440 instead of 1415),
            ' so the lower row spreads slightly wider than the upper.
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 727px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1815px'>"

            ' Each logo goes 114px below its podium's top (433 to 547) and 24px right of its
            ' podium's left (752 to 776), at 44px wide, so it lands on the podium. Pick 1 takes
            ' the leftmost upper slot, and picks then run left to right across the upper row
            ' before moving to the lower row.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 547px; left: 776px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 547px; left: 901px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 547px; left: 1026px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 547px; left: 1151px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 547px; left: 1439px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 547px; left: 1564px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 547px; left: 1689px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(8)).GetLogoPath + " style='position: fixed; top: 547px; left: 1814px; width:44px; height 44px'>"

            ' Lower-row logos use the same offsets from their podiums: 659 plus 114 gives 773 for
            ' the top, and 727 plus 24 gives 751 for the left. Picks 9 to 16 fill these slots left
            ' to right.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(9)).GetLogoPath + " style='position: fixed; top: 773px; left: 751px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(10)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(11)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(12)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(13)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(14)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(15)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(16)).GetLogoPath + " style='position: fixed; top: 773px; left: 1839px; width:44px; height 44px'>"

        ElseIf League.NumTeams = 30 Then

            ' With 30 teams there are 14 draws. The upper row drops the innermost podium of each
            ' group (1127 on the left and 1415 on the right), leaving 3 plus 3 on top and the full
            ' 4 plus 4 below.
            iMaxDraws = 14

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 752px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 877px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1002px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1540px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1665px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1790px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 727px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1815px'>"

            ' Picks 1 to 3 sit on the upper-left podiums. Picks 4 to 6 jump to the upper-right
            ' group at 1564, 1689 and 1814, which are the podium lefts 1540, 1665 and 1790 plus
            ' 24.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 547px; left: 776px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 547px; left: 901px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 547px; left: 1026px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 547px; left: 1564px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 547px; left: 1689px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 547px; left: 1814px; width:44px; height 44px'>"

            ' Picks 7 to 14 fill the complete lower row, the same slots that picks 9 to 16 use in
            ' the 32-team layout.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 773px; left: 751px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(8)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(9)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(10)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(11)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(12)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(13)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(14)).GetLogoPath + " style='position: fixed; top: 773px; left: 1839px; width:44px; height 44px'>"

            ' Envelopes sit on a grid of four columns (lefts 76, 232, 388 and 544, spaced 156px
            ' apart) and three rows (tops 472, 672 and 872). They fill backward from the
            ' bottom-right slot. Here the two unused draws take the last two slots of the 872 row.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 29 Then

            ' With 29 teams there are 13 draws. The upper row keeps the three left podiums at 752,
            ' 877 and 1002 but only two right ones at 1540 and 1665; the lower row is full. That
            ' gives 3 + 2 + 8 = 13.
            iMaxDraws = 13

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 752px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 877px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1002px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1540px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1665px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 727px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1815px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 547px; left: 776px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 547px; left: 901px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 547px; left: 1026px; width:44px; height 44px'>"

            ' The two upper-right logos at 1564 and 1689 match podiums 1540 and 1665. Picks 6 to
            ' 13 then fill the full lower row.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 547px; left: 1564px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 547px; left: 1689px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 773px; left: 751px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(8)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(9)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(10)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(11)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(12)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(13)).GetLogoPath + " style='position: fixed; top: 773px; left: 1839px; width:44px; height 44px'>"

            ' Three envelopes take the last three slots of the bottom envelope row, at lefts 232,
            ' 388 and 544.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 27 Then

            ' With 27 teams there are 11 draws. The upper row uses the podiums nearest the middle:
            ' 877, 1002 and 1127 on the left, and 1415 and 1540 on the right. The lower row drops
            ' its outermost podiums, 727 and 1815, leaving 3 plus 3, so 5 + 6 = 11.
            iMaxDraws = 11

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 877px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1002px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1127px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1415px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1540px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"

            ' Picks 1 to 3 start one slot further right than in the larger layouts (901 instead of
            ' 776), following the podiums that start at 877.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 547px; left: 901px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 547px; left: 1026px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 547px; left: 1151px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 547px; left: 1439px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 547px; left: 1564px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(8)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(9)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(10)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(11)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"

            ' Five envelopes fill the whole 872 row plus the last slot of the 672 row. That
            ' continues the backward fill from the bottom-right corner.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 544px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 25 Then

            ' With 25 teams there are 9 draws. The upper row keeps only the three podiums nearest
            ' the centre (1002 and 1127 on the left, 1415 on the right). The lower row keeps the
            ' same 3 plus 3 as the 27-team layout.
            iMaxDraws = 9

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1002px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1127px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 433px; left: 1415px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"

            ' Picks 1 and 2 sit at 1026 and 1151 and pick 3 at 1439, each 24px right of its
            ' podium. Picks 4 to 9 then fill the six lower slots.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 547px; left: 1026px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 547px; left: 1151px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 547px; left: 1439px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(8)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(9)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"

            ' Seven envelopes take the last three slots of the 672 row and all four of the 872
            ' row.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 544px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 16 Or League.NumTeams = 12 Then

            ' League sizes 16 and 12 share this layout with 8 draws. The upper podium row and its
            ' logo row are not drawn at all; only the full lower row at top 659 is used.
            iMaxDraws = 8

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 727px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1815px'>"

            ' Because only the lower row exists here, pick 1 starts at the lower-left logo slot
            ' (751) rather than the upper one. Picks 1 to 8 then fill the lower row left to right.
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 773px; left: 751px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(8)).GetLogoPath + " style='position: fixed; top: 773px; left: 1839px; width:44px; height 44px'>"

            ' Eight envelopes fill the 672 and 872 rows completely, leaving the 472 row empty.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 23 Then

            ' With 23 teams there are 7 draws. Only the lower row is used: four podiums on the
            ' left and three on the right, with the outermost right podium at 1815 dropped.
            iMaxDraws = 7

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 727px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 773px; left: 751px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(7)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"

            ' Nine envelopes: the single last slot of the 472 row, then the whole 672 and 872
            ' rows.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 22 Or League.NumTeams = 10 Then

            ' League sizes 22 and 10 share this layout with 6 draws. The lower row keeps the three
            ' inner podiums of each group, dropping 727 and 1815.
            iMaxDraws = 6

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 852px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1690px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 773px; left: 876px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(5)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(6)).GetLogoPath + " style='position: fixed; top: 773px; left: 1714px; width:44px; height 44px'>"

            ' Ten envelopes: the last two slots of the 472 row (388 and 544), then the whole 672
            ' and 872 rows.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        ElseIf League.NumTeams = 8 Then

            ' With 8 teams there are 4 draws, on the two podiums nearest the centre on each side
            ' (977 and 1102, 1440 and 1565).
            iMaxDraws = 4

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 977px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1102px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1440px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/atpodium.png style='position: fixed; top: 659px; left: 1565px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(1)).GetLogoPath + " style='position: fixed; top: 773px; left: 1001px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(2)).GetLogoPath + " style='position: fixed; top: 773px; left: 1126px; width:44px; height 44px'>"

            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(3)).GetLogoPath + " style='position: fixed; top: 773px; left: 1464px; width:44px; height 44px'>"
            sHTML = sHTML + "<img src=disk://graphics/logos/" + TeamList.Item(sDraftOrder(4)).GetLogoPath + " style='position: fixed; top: 773px; left: 1589px; width:44px; height 44px'>"

            ' Twelve envelopes fill every slot of the envelope grid, three rows of four.
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 472px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 672px; left: 544px'>"

            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 76px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 232px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 388px'>"
            sHTML = sHTML + "<img src=app://html/images/lottery/fadedenvelope.png style='position: fixed; top: 872px; left: 544px'>"

        End If

        ' The assembled podium, logo and envelope markup goes to the element matched by #podiums
        ' in one call. Nothing is written there until all branches above have finished.
        webui.html("#podiums", sHTML & "", False)

        sHTML = ""

        ' The pick list starts as a four-column grid container. Each column opened inside the loop
        ' is a fixed 250px wide.
        sHTML = "<div class='ui four column grid'>"

        ' The loop always runs 16 times, whatever iMaxDraws is, so the column wrappers stay
        ' balanced. Columns open at picks 1, 5, 9 and 13 and close at 4, 8, 12 and 16, giving
        ' exactly four opened and four closed.
        For i = 1 To 16

            ' Each column holds up to four consecutive pick numbers: column one picks 1 to 4,
            ' column two picks 5 to 8, and so on.
            If i = 1 Or i = 5 Or i = 9 Or i = 13 Then

                sHTML = sHTML + "<div class='ui column' style='width:250px'>"

            End If

            ' Only picks up to iMaxDraws get a label; later iterations just open and close
            ' columns. For example, with iMaxDraws = 6, column one shows picks 1 to 4, column two
            ' shows picks 5 and 6, and columns three and four are emitted empty. Since the largest
            ' iMaxDraws set above is 16, no label falls outside the loop's range.
            If i <= iMaxDraws Then

                ' The team's PrimeColor is treated as an OLE color (red in the low byte) and
                ' converted to an HTML color string for the inline background. For example, an OLE
                ' value of 255 becomes pure red.
                s = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(sDraftOrder(i)).PrimeColor))

                ' Each label sits in a wrapper whose id combines picklabel with the pick number,
                ' such as picklabel3 for pick 3. That makes every label individually addressable
                ' by its pick.
                sHTML = sHTML + "<div id='picklabel" & i & "'>"

                ' The label is 225px wide inside the 250px column, with white text over the team's
                ' color from the line above.
                sHTML = sHTML + "<div class='ui label' style='width:225px; color:white; background-color:" & s & "'>"
                ' The logo uses the same sDraftOrder entry as the podium logos, so the list and
                ' the podiums show the same team for each pick.
                sHTML = sHTML + "<img src='disk://graphics/logos/" & TeamList.Item(sDraftOrder(i)).GetLogoPath & "'>"

                ' When the two arrays agree for this pick, the plain label from sTeamLabel is
                ' shown. When they differ, the label is kept and the abbreviation of the
                ' sUpdatedOrder team is appended.
                If sDraftOrder(i) = sUpdatedOrder(i) Then
                    sHTML = sHTML + sTeamLabel(i)
                Else
                    ' Two non-breaking spaces separate the label from the bracketed note. The
                    ' abbreviation is looked up in TeamList with the sUpdatedOrder value, while
                    ' the logo and color above come from sDraftOrder.
                    sHTML = sHTML + sTeamLabel(i) + "&nbsp;&nbsp;[To " + TeamList.Item(sUpdatedOrder(i)).GetTeamAbbrev + "]"
                End If

                ' This closes both the label div and its picklabel wrapper. The line break stacks
                ' the next label below this one within the same column.
                sHTML = sHTML + "</div></div><br />"

            End If

            ' Closing at picks 4, 8, 12 and 16 mirrors the openings at 1, 5, 9 and 13. Changing
            ' one set without the other would leave unbalanced divs in #odds.
            If i = 4 Or i = 8 Or i = 12 Or i = 16 Then

                sHTML = sHTML & "</div>"

            End If

        Next

        ' This closes the outer four-column grid opened before the loop.
        sHTML = sHTML & "</div>"

        ' The finished pick list goes to the element matched by #odds, after the podium layout has
        ' already been written to #podiums.
        webui.html("#odds", sHTML & "", False)

    End Sub

End Class
