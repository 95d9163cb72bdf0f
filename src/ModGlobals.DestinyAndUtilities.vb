' Assigns each side one of 23 destiny types by a weighted random roll, renders that type as HTML
' and decides by table whether two types clash or are friends. It also holds smaller shared
' helpers: scouting costs per region, pool-file lookup, card-order reset, player lookup by unique
' id, colour conversions and a database backup. ChooseDestiny produces the ids from 1 to 23 that
' ShowDestiny, CheckDestinyProblem and CheckDestinyFriends take, so the three tables must keep the
' same numbering. Shared state lives outside the functions: the CardOrder array, PlayerList,
' League and the page elements written through g_webUI.
Imports ElectricUI
Imports ElectricUI.Au

Partial Module ModGlobals
    ''' <summary>
    ''' Value type for one offer: two team integers, a text field and five integer slots for each
    ''' side of the exchange. Being a Structure, assigning it to another variable copies all
    ''' thirteen fields.
    ''' </summary>
    Public Structure typOffer
        Dim iTeam1 As Integer
        Dim iTeam2 As Integer
        Dim sTrade As String
        Dim iWeTrade1 As Integer
        Dim iWeTrade2 As Integer
        Dim iWeTrade3 As Integer
        Dim iWeTrade4 As Integer
        Dim iWeTrade5 As Integer
        Dim iTheyTrade1 As Integer
        Dim iTheyTrade2 As Integer
        Dim iTheyTrade3 As Integer
        Dim iTheyTrade4 As Integer
        Dim iTheyTrade5 As Integer
    End Structure
    ''' <summary>
    ''' Declared with upper bound 1800, so it holds 1801 integers at indices 0 to 1800, shared
    ''' module-wide for the whole run.
    ''' </summary>
    Public CardOrder(1800) As Integer
#Region "Public Functions"
    ''' <summary>
    ''' Maps one roll onto a type id through cumulative upper bounds, so each id's chance is the
    ''' width of its band in thousandths. Type 1 takes 1-116 (11.6%), type 10 takes 428-511 (8.4%)
    ''' and type 23 only the value 1000. A roll of 500 passes every bound up to 427 and stops at
    ''' 511, giving 10. Moving one threshold shifts chance between two neighbouring ids only.
    ''' </summary>
    Public Function ChooseDestiny() As Integer
        Dim iRnd As Integer
        iRnd = RandomRange(1, 1000)
        If iRnd <= 116 Then
            ChooseDestiny = 1
        ElseIf iRnd <= 165 Then
            ChooseDestiny = 2
        ElseIf iRnd <= 232 Then
            ChooseDestiny = 3
        ElseIf iRnd <= 275 Then
            ChooseDestiny = 4
        ElseIf iRnd <= 290 Then
            ChooseDestiny = 5
        ElseIf iRnd <= 333 Then
            ChooseDestiny = 6
        ElseIf iRnd <= 353 Then
            ChooseDestiny = 7
        ElseIf iRnd <= 385 Then
            ChooseDestiny = 8
        ElseIf iRnd <= 427 Then
            ChooseDestiny = 9
        ElseIf iRnd <= 511 Then
            ChooseDestiny = 10
        ElseIf iRnd <= 593 Then
            ChooseDestiny = 11
        ElseIf iRnd <= 651 Then
            ChooseDestiny = 12
        ElseIf iRnd <= 730 Then
            ChooseDestiny = 13
        ElseIf iRnd <= 754 Then
            ChooseDestiny = 14
        ElseIf iRnd <= 770 Then
            ChooseDestiny = 15
        ElseIf iRnd <= 787 Then
            ChooseDestiny = 16
        ElseIf iRnd <= 830 Then
            ChooseDestiny = 17
        ElseIf iRnd <= 888 Then
            ChooseDestiny = 18
        ElseIf iRnd <= 904 Then
            ChooseDestiny = 19
        ElseIf iRnd <= 971 Then
            ChooseDestiny = 20
        ElseIf iRnd <= 985 Then
            ChooseDestiny = 21
        ElseIf iRnd <= 999 Then
            ChooseDestiny = 22
        ElseIf iRnd <= 1000 Then
            ChooseDestiny = 23
        Else
            ' Reached only when the roll exceeds 1000; a fresh roll then picks among ids 1 to 20.
            ChooseDestiny = RandomRange(1, 20)
        End If
    End Function
    ''' <summary>
    ''' Returns the inline label (icon markup plus the type name) for an id and, as a side effect,
    ''' writes a massive copy of the same icon at opacity 0.025 into two page elements. Each id uses
    ''' identical icon classes in both strings; only the background adds 'massive' and the style.
    ''' </summary>
    Public Function ShowDestiny(iDestiny As Integer) As String
        Dim sIconImage As String
        If iDestiny = 1 Then
            ShowDestiny = "<i class='calendar check icon'></i> Planner"
            sIconImage = "<i class='calendar check massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 2 Then
            ShowDestiny = "<i class='wrench icon'></i> Craftsman"
            sIconImage = "<i class='wrench massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 3 Then
            ShowDestiny = "<i class='shield alternate icon'></i> Protector"
            sIconImage = "<i class='shield alternate massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 4 Then
            ShowDestiny = "<i class='palette icon'></i> Artist"
            sIconImage = "<i class='palette massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 5 Then
            ShowDestiny = "<i class='hands helping icon'></i> Advocate"
            sIconImage = "<i class='hands helping massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 6 Then
            ShowDestiny = "<i class='balance scale icon'></i> Mediator"
            sIconImage = "<i class='balance scale massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 7 Then
            ShowDestiny = "<i class='drafting compass icon'></i> Architect"
            sIconImage = "<i class='drafting compass massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 8 Then
            ShowDestiny = "<i class='graduation cap icon'></i> Thinker"
            sIconImage = "<i class='graduation cap massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 9 Then
            ShowDestiny = "<i class='bolt icon'></i> Promoter"
            sIconImage = "<i class='bolt massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 10 Then
            ShowDestiny = "<i class='bullhorn icon'></i> Director"
            sIconImage = "<i class='bullhorn massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 11 Then
            ShowDestiny = "<i class='theater masks icon'></i> Performer"
            sIconImage = "<i class='theater masks massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 12 Then
            ShowDestiny = "<i class='anchor icon'></i> Anchor"
            sIconImage = "<i class='anchor massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 13 Then
            ShowDestiny = "<i class='medal icon'></i> Champion"
            sIconImage = "<i class='medal massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 14 Then
            ShowDestiny = "<i class='gift icon'></i> Giver"
            sIconImage = "<i class='gift massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 15 Then
            ShowDestiny = "<i class='lightbulb icon'></i> Visionary"
            sIconImage = "<i class='lightbulb massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 16 Then
            ShowDestiny = "<i class='user tie icon'></i> Commander"
            sIconImage = "<i class='user tie massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 17 Then
            ShowDestiny = "<i class='universal access icon'></i> Achiever"
            sIconImage = "<i class='universal access massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 18 Then
            ShowDestiny = "<i class='chess bishop icon'></i> Guardian"
            sIconImage = "<i class='chess bishop massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 19 Then
            ShowDestiny = "<i class='eraser icon'></i> Perfectionist"
            sIconImage = "<i class='eraser massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 20 Then
            ShowDestiny = "<i class='cloud rain icon'></i> Worrier"
            sIconImage = "<i class='cloud rain massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 21 Then
            ShowDestiny = "<i class='directions icon'></i> Outsider"
            sIconImage = "<i class='directions massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 22 Then
            ShowDestiny = "<i class='star icon'></i> Showstopper"
            sIconImage = "<i class='star massive icon' style='opacity:0.025'></i>"
        ElseIf iDestiny = 23 Then
            ShowDestiny = "<i class='gem icon'></i> Iconic"
            sIconImage = "<i class='gem massive icon' style='opacity:0.025'></i>"
        Else
            ' Ids outside 1 to 23, including 0, return an empty label.
            ShowDestiny = ""
        End If
        ' Both elements receive the same markup on every call, so #transparenticon and
        ' #transparenticoncoach always show the same background.
        g_webUI.html("#transparenticon", sIconImage, False)
        g_webUI.html("#transparenticoncoach", sIconImage, False)
    End Function
    ''' <summary>
    ''' Decides by chance whether two types clash. A first roll from 1 to 100 must be 60 or less, or
    ''' the answer is False. Past that gate, pairs in a type's first list always clash, and pairs in
    ''' its second list clash only when a second roll is below 50, i.e. on 49 of 100 values. With
    ''' uniform rolls, a sure pair clashes about 60% of the time and a half pair about 0.60 × 0.49 ≈
    ''' 29%.
    ''' </summary>
    Public Function CheckDestinyProblem(iDestinyMe As Integer, iDestinyOpp As Integer) As Boolean
        CheckDestinyProblem = False
        Dim iRnd As Integer
        iRnd = RandomRange(1, 100)
        ' Values 61 to 100 skip the whole table, so even a sure pair goes without a clash 40% of
        ' the time.
        If iRnd <= 60 Then
            ' The second roll is drawn before the table is consulted, so it is taken even for
            ' pairs that cannot clash.
            iRnd = RandomRange(1, 100)

            ' The table is symmetric: 8 against 12 clashes as often as 12 against 8. Type 23, and
            ' any id outside 1-22, never clashes on either side.
            If iDestinyMe = 1 Then
                ' Example: type 1 against type 6 clashes whenever the gate passes; against type 7
                ' it also needs the second roll below 50.
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 7 Or iDestinyOpp = 8 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Or iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 2 Then
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 17 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 3 Then
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 7 Or iDestinyOpp = 8 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 4 Then
                ' Unlike types 1 to 3, type 4 has no clash with 14, which it lists as a friend in
                ' CheckDestinyFriends.
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 5 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 17 Or iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 5 Then
                If iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 10 Or iDestinyOpp = 17 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Or iDestinyOpp = 22 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 6 Then
                If iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 10 Or iDestinyOpp = 17 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 7 Then
                If iDestinyOpp = 21 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 10 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 8 Then
                ' Type 8 has only half-chance clashes.
                If iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 9 Then
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Or iDestinyOpp = 21 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 17 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 10 Then
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Or iDestinyOpp = 21 Or iDestinyOpp = 22 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 7 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 11 Then
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Or iDestinyOpp = 21 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 17 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 12 Then
                If iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Or iDestinyOpp = 5 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 7 Or iDestinyOpp = 8 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 13 Then
                ' Type 13 has the longest sure list and no half-chance entries.
                If iDestinyOpp = 4 Or iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 10 Or iDestinyOpp = 17 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Or iDestinyOpp = 21 Or iDestinyOpp = 22 Then
                    CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 14 Then
                If iDestinyOpp = 11 Or iDestinyOpp = 2 Or iDestinyOpp = 9 Or iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 10 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Then
                    CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 15 Then
                ' Like type 8, type 15 has only half-chance clashes.
                If iDestinyOpp = 3 Or iDestinyOpp = 12 Or iDestinyOpp = 1 Or iDestinyOpp = 10 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Or iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 16 Then
                If iDestinyOpp = 22 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 17 Then
                If iDestinyOpp = 5 Or iDestinyOpp = 6 Or iDestinyOpp = 13 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 2 Or iDestinyOpp = 4 Or iDestinyOpp = 9 Or iDestinyOpp = 11 Or iDestinyOpp = 17 Or iDestinyOpp = 21 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 18 Then
                If iDestinyOpp = 5 Or iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 7 Or iDestinyOpp = 8 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 19 Then
                If iDestinyOpp = 21 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 1 Or iDestinyOpp = 3 Or iDestinyOpp = 10 Or iDestinyOpp = 12 Or iDestinyOpp = 18 Or iDestinyOpp = 20 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 20 Then
                If iDestinyOpp = 5 Or iDestinyOpp = 6 Or iDestinyOpp = 13 Or iDestinyOpp = 14 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 7 Or iDestinyOpp = 8 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 21 Then
                If iDestinyOpp = 7 Or iDestinyOpp = 9 Or iDestinyOpp = 10 Or iDestinyOpp = 11 Or iDestinyOpp = 13 Or iDestinyOpp = 19 Or iDestinyOpp = 22 Then
                    CheckDestinyProblem = True
                ElseIf iDestinyOpp = 1 Or iDestinyOpp = 4 Or iDestinyOpp = 5 Or iDestinyOpp = 6 Or iDestinyOpp = 15 Or iDestinyOpp = 16 Or iDestinyOpp = 17 Then
                    If iRnd < 50 Then CheckDestinyProblem = True
                End If
            ElseIf iDestinyMe = 22 Then
                ' Type 22 has only sure clashes, and each of these five types lists 22 in its own
                ' sure list.
                If iDestinyOpp = 5 Or iDestinyOpp = 10 Or iDestinyOpp = 13 Or iDestinyOpp = 16 Or iDestinyOpp = 21 Then
                    CheckDestinyProblem = True
                End If
            Else

            End If
        End If
    End Function
    ''' <summary>
    ''' Friendship is fixed, with no random roll. Unlike the clash table it is one-directional: 21
    ''' and 22 have no friends, yet 23 counts 21 as a friend. Every type from 1 to 20 counts 23 as
    ''' a friend.
    ''' </summary>
    Public Function CheckDestinyFriends(iDestinyMe As Integer, iDestinyOpp As Integer) As Boolean
        ' Among types 1 to 20, every listed pair is mutual: 1 names 9 and 9 names 1, and 2 names
        ' 18 and 18 names 2. An id outside 1 to 23 as the first argument falls through every
        ' branch and keeps False.
        CheckDestinyFriends = False
        If iDestinyMe = 1 Then
            If iDestinyOpp = 9 Or iDestinyOpp = 11 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 2 Then
            If iDestinyOpp = 10 Or iDestinyOpp = 12 Or iDestinyOpp = 18 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 3 Then
            If iDestinyOpp = 9 Or iDestinyOpp = 11 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 4 Then
            If iDestinyOpp = 10 Or iDestinyOpp = 12 Or iDestinyOpp = 14 Or iDestinyOpp = 18 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 5 Then
            If iDestinyOpp = 13 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 6 Then
            If iDestinyOpp = 14 Or iDestinyOpp = 16 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 7 Then
            If iDestinyOpp = 13 Or iDestinyOpp = 15 Or iDestinyOpp = 19 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 8 Then
            If iDestinyOpp = 10 Or iDestinyOpp = 16 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 9 Then
            If iDestinyOpp = 1 Or iDestinyOpp = 3 Or iDestinyOpp = 20 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 10 Then
            If iDestinyOpp = 2 Or iDestinyOpp = 4 Or iDestinyOpp = 8 Or iDestinyOpp = 17 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 11 Then
            If iDestinyOpp = 1 Or iDestinyOpp = 3 Or iDestinyOpp = 20 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 12 Then
            If iDestinyOpp = 2 Or iDestinyOpp = 4 Or iDestinyOpp = 17 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 13 Then
            If iDestinyOpp = 5 Or iDestinyOpp = 7 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 14 Then
            If iDestinyOpp = 4 Or iDestinyOpp = 6 Or iDestinyOpp = 17 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 15 Then
            If iDestinyOpp = 5 Or iDestinyOpp = 7 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 16 Then
            If iDestinyOpp = 6 Or iDestinyOpp = 8 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 17 Then
            If iDestinyOpp = 10 Or iDestinyOpp = 12 Or iDestinyOpp = 14 Or iDestinyOpp = 18 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 18 Then
            If iDestinyOpp = 2 Or iDestinyOpp = 4 Or iDestinyOpp = 17 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 19 Then
            If iDestinyOpp = 5 Or iDestinyOpp = 7 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 20 Then
            If iDestinyOpp = 9 Or iDestinyOpp = 11 Or iDestinyOpp = 23 Then
                CheckDestinyFriends = True
            End If
        ElseIf iDestinyMe = 21 Then

        ElseIf iDestinyMe = 22 Then

        ElseIf iDestinyMe = 23 Then
            ' Type 23 befriends every opponent except 22, including another 23 and ids outside 1
            ' to 23.
            CheckDestinyFriends = True
            If iDestinyOpp = 22 Then CheckDestinyFriends = False
        End If
    End Function
    ''' <summary>
    ''' Two five-step scales: regions 1 to 5 cost 25, 50, 75, 100 and 150, and regions 6 to 10 cost
    ''' 30, 60, 90, 125 and 175. Each of 6 to 10 costs more than the region five below it; region 8
    ''' costs 90 against region 3's 75. Any other region assigns nothing, and the function returns
    ''' 0, the Integer default.
    ''' </summary>
    Public Function GetScoutEffortPoints(iRegion As Integer) As Integer
        If iRegion = 1 Then
            GetScoutEffortPoints = 25 'points
        ElseIf iRegion = 2 Then
            GetScoutEffortPoints = 50 'points
        ElseIf iRegion = 3 Then
            GetScoutEffortPoints = 75 'points
        ElseIf iRegion = 4 Then
            GetScoutEffortPoints = 100 'points
        ElseIf iRegion = 5 Then
            GetScoutEffortPoints = 150 'points
        ElseIf iRegion = 6 Then
            GetScoutEffortPoints = 30 'points
        ElseIf iRegion = 7 Then
            GetScoutEffortPoints = 60 'points
        ElseIf iRegion = 8 Then
            GetScoutEffortPoints = 90 'points
        ElseIf iRegion = 9 Then
            GetScoutEffortPoints = 125 'points
        ElseIf iRegion = 10 Then
            GetScoutEffortPoints = 175 'points
        End If
    End Function
    ''' <summary>
    ''' Probes the pool files from 22 down to 20 and returns the bare name of the first one present,
    ''' so a folder with both 21 and 20 yields the 21 file. Callers must prepend League.GetDDSCBPath
    ''' to open it. The name is joined directly, so that path has to end with its own separator. An
    ''' empty string means none was found.
    ''' </summary>
    Public Function GetDDSCBFiles() As String
        If fileExists(League.GetDDSCBPath + "DDSCB22Pool.rkf") Then
            GetDDSCBFiles = "DDSCB22Pool.rkf"
        ElseIf fileExists(League.GetDDSCBPath + "DDSCB21Pool.rkf") Then
            GetDDSCBFiles = "DDSCB21Pool.rkf"
        ElseIf fileExists(League.GetDDSCBPath + "DDSCB20Pool.rkf") Then
            GetDDSCBFiles = "DDSCB20Pool.rkf"
        Else
            GetDDSCBFiles = ""
        End If
    End Function
    ''' <summary>
    ''' Resets the shared CardOrder in place over indices 1 to 1800; index 0 is not touched.
    ''' </summary>
    Public Sub ClearCardOrder()
        For i As Integer = 1 To 1800
            CardOrder(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Linear search of PlayerList from position 1 to Count, returning the PlayerID of the first
    ''' entry whose unique id equals sUID. -100 is the not-found result, also returned for an empty
    ''' list because the loop then never runs. sUID is passed ByRef but only read.
    ''' </summary>
    Public Function ActivePlayerID(ByRef sUID As String) As Integer

        ActivePlayerID = -100

        For index As Short = 1 To PlayerList.Count Step 1
            If PlayerList.Item(index).GetUniqueID() = sUID Then
                ActivePlayerID = PlayerList.Item(index).PlayerID
                ' Setting the counter to Count makes Next step past the end, so the loop stops at
                ' the first match and a later duplicate cannot overwrite it.
                index = PlayerList.Count
            End If
        Next


    End Function
    ''' <summary>
    ''' Blends each RGB channel of an HTML color toward white for a positive percent, or toward
    ''' black for a negative one, by the fraction |percent|; alpha is dropped. Each channel becomes
    ''' Round((target − c) × p) + c, and Math.Round rounds halves to even.
    ''' </summary>
    Public Function LightenColor(sColor As String, percent As Double) As String
        'find original color
        Dim colorLight As Color = System.Drawing.ColorTranslator.FromHtml(sColor)

        ' sign holds the target channel value, 255 or 0; percent is then made positive. A percent
        ' of 0 returns the color unchanged.
        Dim sign As Integer = If((percent < 0), 0, 255)
        percent = If((percent < 0), percent * -1, percent)

        ' Adds 0x1000000 so the hex string always has seven digits; dropping the first leaves six,
        ' with leading zeros kept. Example: "#336699" at 0.5 gives R 153 (99), G 178 (B2, since
        ' 76.5 rounds to 76) and B 204 (CC), so "#99B2CC". Percent is expected within -1 to 1;
        ' beyond that, a channel passes 255 and spills into the neighbouring digits.
        LightenColor = "#" & ((CInt(&H1000000 + (Math.Round((sign - colorLight.R) * percent) + colorLight.R) * &H10000 + (Math.Round((sign - colorLight.G) * percent) + colorLight.G) * &H100 + (Math.Round((sign - colorLight.B) * percent) + colorLight.B)))).ToString("X").Substring(1)

    End Function
    ''' <summary>
    ''' Reads a decimal string holding an OLE color integer, laid out 0x00BBGGRR with red in the low
    ''' byte, and returns "#RRGGBB". Example: "255" gives "#FF0000" and "16711680" gives "#0000FF".
    ''' A non-numeric string makes CInt throw.
    ''' </summary>
    Public Function ConvertHexColor(sColor As String) As String

        ConvertHexColor = "#" & ColorTranslator.FromOle(CInt(sColor)).R.ToString("X2") & ColorTranslator.FromOle(CInt(sColor)).G.ToString("X2") & ColorTranslator.FromOle(CInt(sColor)).B.ToString("X2")
    End Function

#End Region
    Private Sub g_webUI_OnLoadEnd()

    End Sub

    ''' <summary>
    ''' Saves dbToBackUp under backupFileName, then issues the SQLite VACUUM statement only on the
    ''' object saveAs returns, which rebuilds and compacts that file. That object's connection is
    ''' closed and the object disposed before returning, while dbToBackUp stays with the caller.
    ''' </summary>
    Public Sub BackupAndClean(dbToBackUp As DataAccess.SQLite, backupFileName As String)
        Dim backupDb As DataAccess.SQLite = dbToBackUp.saveAs(backupFileName, False)
        backupDb.executeSQL("vacuum", Nothing)
        backupDb.Connection.Close()
        backupDb.Dispose()
    End Sub


End Module
