Partial Module modReports
    ''' <summary>
    ''' Scouting report categories of InitializeComments, with the rating each one reads (slot 1,
    ''' the current ratings).
    ''' </summary>
    Private ReadOnly sCommentSkills() As String = {"scoring", "passing", "ball handling", "rebounding", "shot blocking", "steals", "defense", "inside shooting", "outside shooting"}

    ''' <summary>
    ''' Maps category 0 to 8 to one score from the current ratings. Rebounding and both shooting
    ''' categories add two ratings, so their cutoffs are compared against sums. Any index above 7
    ''' falls through to outside shooting.
    ''' </summary>
    Private Function CommentSkill(ByVal p As clsPlayer, ByVal iSkill As Integer) As Integer
        Select Case iSkill
            Case 0 : Return p.GetScoring(1)
            Case 1 : Return p.GetPassing(1)
            Case 2 : Return p.GetHandling(1)
            Case 3 : Return p.GetOReb(1) + p.GetDReb(1)
            Case 4 : Return p.GetBlock(1)
            Case 5 : Return p.GetSteal(1)
            Case 6 : Return p.GetDefender(1)
            Case 7 : Return p.GetFG_RA(1) + p.GetFG_ITP(1)
            Case Else : Return p.GetFG_COR(1) + p.GetFG_ATB(1)
        End Select
    End Function

    ''' <summary>
    ''' Rewrites the Players table of career.pbb, the scouting report of every player (RookieID =
    ''' PlayerID): a skill among the best 15% of all players is a strength, one among the worst 15%
    ''' a weakness.
    ''' </summary>
    Public Sub InitializeComments()
        Dim lPlayers As New List(Of clsPlayer)
        Dim iTop(8) As Integer, iBottom(8) As Integer
        Dim i As Integer, s As Integer
        Dim sStrengths As String, sWeaknesses As String

        ' Nothing entries in PlayerList are skipped. If none remain, the sub exits before the
        ' DELETE, so the Players table keeps its old rows.
        For i = 1 To PlayerList.Count
            If PlayerList.Item(i) IsNot Nothing Then lPlayers.Add(PlayerList.Item(i))
        Next i
        If lPlayers.Count = 0 Then Exit Sub
        For s = 0 To 8
            ' Each category's scores are sorted in ascending order. The cutoffs are taken at
            ' floored positions. Example: 101 players give (100 * 15) \ 100 = 15 for the bottom
            ' cutoff and 85 for the top one.
            Dim lValues As List(Of Integer) = lPlayers.Select(Function(p) CommentSkill(p, s)).OrderBy(Function(v) v).ToList()
            iBottom(s) = lValues((lValues.Count - 1) * 15 \ 100)
            iTop(s) = lValues((lValues.Count - 1) * 85 \ 100)
        Next s

        ' The table is emptied first, so each call replaces every scouting report rather than
        ' adding to them.
        g_gameDB.executeSQL("DELETE FROM Players")
        Using tr As System.Data.SQLite.SQLiteTransaction = g_gameDB.Connection.BeginTransaction()
            Using cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO Players (RookieID, Strengths, Weaknesses) VALUES (@RookieID, @Strengths, @Weaknesses)", g_gameDB.Connection, tr)
                For Each p As clsPlayer In lPlayers
                    sStrengths = ""
                    sWeaknesses = ""
                    For s = 0 To 8
                        ' Both tests are strict, so a player exactly at a cutoff is listed as
                        ' neither a strength nor a weakness. Names are joined with commas in
                        ' sCommentSkills order.
                        If CommentSkill(p, s) > iTop(s) Then sStrengths = sStrengths & If(sStrengths = "", "", ", ") & sCommentSkills(s)
                        If CommentSkill(p, s) < iBottom(s) Then sWeaknesses = sWeaknesses & If(sWeaknesses = "", "", ", ") & sCommentSkills(s)
                    Next s
                    ' The one command is reused for every row, so old parameters are cleared
                    ' before each insert. The Commit below makes all inserted rows take effect
                    ' together.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@RookieID", p.PlayerID)
                    ' A player with no strengths gets an empty string, not the bold heading alone.
                    cmd.Parameters.AddWithValue("@Strengths", If(sStrengths = "", "", "<b>Strengths:</b> " & sStrengths))
                    cmd.Parameters.AddWithValue("@Weaknesses", If(sWeaknesses = "", "", "<b>Weaknesses:</b> " & sWeaknesses))
                    cmd.ExecuteNonQuery()
                Next
            End Using
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Rewrites the FantasyGuide table for the season about to start, from the players of the
    ''' league's own teams valued by their credits: Position 1 to 5 the best 15 at each position,
    ''' 6 the best 50 overall, 7 ten sleepers (outside the 50, the highest potential credits).
    ''' </summary>
    Public Sub InitializeFantasyGuide()
        Dim lPlayers As New List(Of clsPlayer)
        Dim lTop50 As List(Of clsPlayer)
        Dim i As Integer

        For i = 1 To PlayerList.Count
            If PlayerList.Item(i) IsNot Nothing Then
                ' Only players on teams 1 to NumTeams are ranked. Free agents and players on teams
                ' above NumTeams never appear in the guide.
                If PlayerList.Item(i).TeamID >= 1 And PlayerList.Item(i).TeamID <= League.NumTeams Then lPlayers.Add(PlayerList.Item(i))
            End If
        Next i
        ' The list is sorted once here. The Where and Take calls below keep this order, so each
        ' position's 15 are also ranked by CalcCredits.
        lPlayers = lPlayers.OrderByDescending(Function(p) CalcCredits(p.PlayerID)).ToList()
        lTop50 = lPlayers.Take(50).ToList()

        g_gameDB.executeSQL("DELETE FROM FantasyGuide")
        Using tr As System.Data.SQLite.SQLiteTransaction = g_gameDB.Connection.BeginTransaction()
            Using cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO FantasyGuide (Position, Rank, PlayerID) VALUES (@Position, @Rank, @PlayerID)", g_gameDB.Connection, tr)
                For i = 1 To 5
                    ' iPos gives the lambda its own copy of the loop value. The query runs inside
                    ' AddFantasyRanks during this same iteration.
                    Dim iPos As Integer = i
                    AddFantasyRanks(cmd, iPos, lPlayers.Where(Function(p) p.Position = iPos).Take(15))
                Next i
                AddFantasyRanks(cmd, 6, lTop50)
                ' Except drops the top 50 before the rest are sorted again by CalcPOTCredits. With
                ' fewer than 60 eligible players, fewer than 10 sleepers are written.
                AddFantasyRanks(cmd, 7, lPlayers.Except(lTop50).OrderByDescending(Function(p) CalcPOTCredits(p.PlayerID)).Take(10))
            End Using
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Ranks are numbered from 1 in the order lRanked yields. A short sequence simply writes fewer
    ''' rows, and an empty one writes none.
    ''' </summary>
    Private Sub AddFantasyRanks(ByVal cmd As System.Data.SQLite.SQLiteCommand, ByVal iPosition As Integer, ByVal lRanked As IEnumerable(Of clsPlayer))
        Dim iRank As Integer = 0
        For Each p As clsPlayer In lRanked
            iRank += 1
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@Position", iPosition)
            cmd.Parameters.AddWithValue("@Rank", iRank)
            cmd.Parameters.AddWithValue("@PlayerID", p.PlayerID)
            cmd.ExecuteNonQuery()
        Next
    End Sub
End Module
