''' <summary>
''' Maps a stat abbreviation and a position number to a fixed baseline value stored as literals
''' inside one function. GetBaseline walks an If/ElseIf chain to find the abbreviation, then uses a
''' Select Case on the position to pick one of five values. No state is kept between calls, so
''' callers can invoke it in any order and as often as they like. Any combination the tables don't
''' cover comes back as 0.
''' </summary>
Module modBaselines
    ''' <summary>
    ''' Every table value below is nonzero, so a result of exactly 0 means the abbreviation or the
    ''' position was not recognized. Examples are GetBaseline(0, "FGA"), or GetBaseline(3, "fga")
    ''' under the default binary string comparison.
    ''' </summary>
    Public Function GetBaseline(ByVal iPosition As Integer, ByVal sType As String) As Double
        'Computes the baseline stat
        'Position is column index 1-5
        'sType is the abbreviation of the stat
        If sType = "DunkRate" Then
            ' A position outside 1 to 5 matches no Case, here or in any other table. Control then
            ' reaches End Function and the implicit Double return value of 0 comes back. For
            ' example, iPosition = 6 with "DunkRate" gives 0, not an error.
            Select Case iPosition
                Case 1 : Return 3.44
                Case 2 : Return 9.32
                ' The integer literal 16 is widened to Double on return, so the caller gets 16.0
                ' like the other entries.
                Case 3 : Return 16
                Case 4 : Return 15.12
                Case 5 : Return 21.72
            End Select
        ElseIf sType = "FGA" Then
            ' Stat names are tested one after another from top to bottom. The names are all
            ' distinct, so the order changes only how many comparisons run, never which table is
            ' chosen. Example: GetBaseline(3, "FGA") fails the "DunkRate" test, enters this block
            ' and returns 5.47.
            Select Case iPosition
                Case 1 : Return 7.47
                Case 2 : Return 7.42
                Case 3 : Return 5.47
                Case 4 : Return 5.03
                Case 5 : Return 5.68
            End Select
        ElseIf sType = "OFGA" Then
            Select Case iPosition
                Case 1 : Return 7.16
                Case 2 : Return 6.23
                Case 3 : Return 4.05
                Case 4 : Return 2.71
                Case 5 : Return 1.36
            End Select
        ElseIf sType = "FCT" Then
            Select Case iPosition
                Case 1 : Return 28.91
                Case 2 : Return 25.31
                Case 3 : Return 17.49
                Case 4 : Return 13.74
                Case 5 : Return 13.53
            End Select
        ElseIf sType = "CS" Then
            Select Case iPosition
                Case 1 : Return 1.79
                Case 2 : Return 2.14
                Case 3 : Return 2.05
                Case 4 : Return 1.86
                Case 5 : Return 0.96
            End Select
        ElseIf sType = "Drive" Then
            Select Case iPosition
                Case 1 : Return 3.76
                Case 2 : Return 2.62
                Case 3 : Return 1.59
                Case 4 : Return 0.65
                Case 5 : Return 0.23
            End Select
        ElseIf sType = "PUJ" Then
            Select Case iPosition
                Case 1 : Return 2.92
                Case 2 : Return 2.39
                Case 3 : Return 0.96
                Case 4 : Return 0.43
                Case 5 : Return 0.25
            End Select
        ElseIf sType = "LocATB" Then
            Select Case iPosition
                Case 1 : Return 4.47
                Case 2 : Return 3.79
                Case 3 : Return 2.29
                Case 4 : Return 1.18
                Case 5 : Return 0.32
            End Select
        ElseIf sType = "LocCOR" Then
            Select Case iPosition
                Case 1 : Return 0.59
                Case 2 : Return 0.76
                Case 3 : Return 0.92
                Case 4 : Return 0.24
                Case 5 : Return 0.04
            End Select

        ElseIf sType = "LocMID" Then
            Select Case iPosition
                Case 1 : Return 1.98
                Case 2 : Return 1.78
                Case 3 : Return 1.07
                Case 4 : Return 1.36
                Case 5 : Return 1.1
            End Select

        ElseIf sType = "RA" Then
            ' From here through "FT" the tables hold values from about 6 to 79, while every other
            ' table stays below 30. Baselines from different abbreviations are therefore on
            ' different scales and shouldn't be compared with each other directly.
            Select Case iPosition
                Case 1 : Return 53.5
                Case 2 : Return 53.9
                Case 3 : Return 59.1
                Case 4 : Return 60.9
                Case 5 : Return 62.2
            End Select
        ElseIf sType = "ITP" Then
            Select Case iPosition
                Case 1 : Return 31.1
                Case 2 : Return 33
                Case 3 : Return 34.3
                Case 4 : Return 36.6
                Case 5 : Return 40.2
            End Select
        ElseIf sType = "MID" Then
            Select Case iPosition
                Case 1 : Return 40.4
                Case 2 : Return 34
                Case 3 : Return 32.3
                Case 4 : Return 31.4
                Case 5 : Return 30.1
            End Select
        ElseIf sType = "COR" Then
            Select Case iPosition
                Case 1 : Return 32.5
                Case 2 : Return 33.8
                Case 3 : Return 37.8
                Case 4 : Return 22.2
                Case 5 : Return 6.6
            End Select
        ElseIf sType = "ATB" Then
            Select Case iPosition
                Case 1 : Return 32.1
                Case 2 : Return 32.2
                Case 3 : Return 31.4
                Case 4 : Return 16.4
                Case 5 : Return 10.6
            End Select
        ElseIf sType = "FT" Then
            Select Case iPosition
                Case 1 : Return 78.6
                Case 2 : Return 77.5
                Case 3 : Return 73.2
                Case 4 : Return 65.8
                ' Positions 4 and 5 share the same value here, so the result alone can't tell
                ' those two positions apart for this stat.
                Case 5 : Return 65.8
            End Select
        ElseIf sType = "Block" Then
            Select Case iPosition
                Case 1 : Return 0.13
                Case 2 : Return 0.18
                Case 3 : Return 0.3
                Case 4 : Return 0.43
                Case 5 : Return 0.88
            End Select
        ElseIf sType = "DReb" Then
            Select Case iPosition
                Case 1 : Return 2.03
                Case 2 : Return 1.81
                Case 3 : Return 2.2
                Case 4 : Return 2.93
                Case 5 : Return 3.73
            End Select
        ElseIf sType = "OReb" Then
            Select Case iPosition
                Case 1 : Return 0.48
                Case 2 : Return 0.43
                Case 3 : Return 0.67
                Case 4 : Return 1.23
                Case 5 : Return 1.79
            End Select
        ElseIf sType = "Assist" Then
            Select Case iPosition
                Case 1 : Return 3.66
                Case 2 : Return 1.67
                Case 3 : Return 1.08
                Case 4 : Return 0.89
                Case 5 : Return 0.78
            End Select
        ElseIf sType = "Point" Then
            Select Case iPosition
                Case 1 : Return 8.24
                Case 2 : Return 8.13
                Case 3 : Return 6.24
                Case 4 : Return 5.56
                Case 5 : Return 7.16
            End Select
        ElseIf sType = "Steal" Then
            Select Case iPosition
                Case 1 : Return 0.81
                Case 2 : Return 0.7
                Case 3 : Return 0.52
                Case 4 : Return 0.46
                Case 5 : Return 0.42
            End Select
        ElseIf sType = "SFD" Then
            Select Case iPosition
                Case 1 : Return 0.45
                Case 2 : Return 0.67
                Case 3 : Return 0.48
                Case 4 : Return 0.43
                Case 5 : Return 0.79
            End Select
        ElseIf sType = "ATO" Then
            Select Case iPosition
                Case 1 : Return 2.61
                Case 2 : Return 1.5
                Case 3 : Return 1.29
                Case 4 : Return 1.14
                Case 5 : Return 0.69
            End Select
        ElseIf sType = "PF" Then
            Select Case iPosition
                Case 1 : Return 13.22
                Case 2 : Return 12.04
                Case 3 : Return 12.43
                Case 4 : Return 8.82
                Case 5 : Return 8.64
            End Select
        ElseIf sType = "DEF" Then
            Select Case iPosition
                Case 1 : Return 7.72
                Case 2 : Return 2.5
                Case 3 : Return 4.37
                Case 4 : Return 4.25
                ' This is the only negative entry in the whole function, so callers must not
                ' assume baselines are non-negative. Position 5 of "DEF" yields -1.1.
                Case 5 : Return -1.1
            End Select
        Else
            ' Unrecognized abbreviations land here. Every Case returns 0, the same value the
            ' function gives when no Case matches, so an unknown stat yields 0 for any position,
            ' not only for 1 to 5.
            Select Case iPosition
                Case 1 : Return 0
                Case 2 : Return 0
                Case 3 : Return 0
                Case 4 : Return 0
                Case 5 : Return 0
            End Select
        End If

    End Function

End Module
