' Keeps one team's ranked record entries, up to 30 per category, in slots 1 to 30 of an array
' whose slot 0 serves as staging and swap space. Every move copies only the fields stored under
' the given sRecord key through clsTeamRecordInd's Get and Set pairs. CascadeRecords inserts the
' slot 0 entry at a rank, ReorderRecords closes a gap, and OrderRecords sorts by value, highest
' first. These three index the array directly, so every slot they touch must first have been
' created through Item.
Option Explicit On
Public Class clsTeamRecord

    Public TeamID As Integer

    ''' <summary>
    ''' 31 slots, 0 to 30.
    ''' </summary>
    Private mvarRecords(30) As clsTeamRecordInd

    Default Public Property Item(ByVal iIndex As Integer) As clsTeamRecordInd
        Get
            ' Creates the entry on first read, so a read never yields Nothing, though the setter
            ' may still store Nothing.
            If mvarRecords(iIndex) Is Nothing Then
                mvarRecords(iIndex) = New clsTeamRecordInd
            End If

            Item = mvarRecords(iIndex)
        End Get
        Set(value As clsTeamRecordInd)
            mvarRecords(iIndex) = value
        End Set
    End Property

    Public Sub CascadeRecords(ByVal sRecord As String, ByVal iSpot As Integer)

        ' Runs downward so each entry moves one rank lower before its slot is overwritten,
        ' dropping the old slot 30 entry; with iSpot 28, 29 goes to 30 and 28 to 29, then slot 0
        ' fills 28.
        For x = 29 To iSpot Step -1
            mvarRecords(x + 1).SetRecordFirstName(sRecord, mvarRecords(x).GetRecordFirstName(sRecord))
            mvarRecords(x + 1).SetRecordLastName(sRecord, mvarRecords(x).GetRecordLastName(sRecord))
            mvarRecords(x + 1).SetRecordHome(sRecord, mvarRecords(x).GetRecordHome(sRecord))
            mvarRecords(x + 1).SetRecordOpp(sRecord, mvarRecords(x).GetRecordOpp(sRecord))
            mvarRecords(x + 1).SetRecordTeam(sRecord, mvarRecords(x).GetRecordTeam(sRecord))
            mvarRecords(x + 1).SetRecordValue(sRecord, mvarRecords(x).GetRecordValue(sRecord))
            mvarRecords(x + 1).SetRecordYear(sRecord, mvarRecords(x).GetRecordYear(sRecord))
        Next x

        ' With iSpot 30 the loop is skipped and slot 0 simply replaces slot 30.
        mvarRecords(iSpot).SetRecordFirstName(sRecord, mvarRecords(0).GetRecordFirstName(sRecord))
        mvarRecords(iSpot).SetRecordLastName(sRecord, mvarRecords(0).GetRecordLastName(sRecord))
        mvarRecords(iSpot).SetRecordHome(sRecord, mvarRecords(0).GetRecordHome(sRecord))
        mvarRecords(iSpot).SetRecordOpp(sRecord, mvarRecords(0).GetRecordOpp(sRecord))
        mvarRecords(iSpot).SetRecordTeam(sRecord, mvarRecords(0).GetRecordTeam(sRecord))
        mvarRecords(iSpot).SetRecordValue(sRecord, mvarRecords(0).GetRecordValue(sRecord))
        mvarRecords(iSpot).SetRecordYear(sRecord, mvarRecords(0).GetRecordYear(sRecord))

    End Sub

    Public Sub ReorderRecords(ByVal sRecord As String, ByVal iSpot As Integer)
        ' Runs upward so each slot is read before it is overwritten; slot 30 is left unchanged, so
        ' its entry ends up in both 29 and 30.
        For x = iSpot To 29
            mvarRecords(x).SetRecordFirstName(sRecord, mvarRecords(x + 1).GetRecordFirstName(sRecord))
            mvarRecords(x).SetRecordLastName(sRecord, mvarRecords(x + 1).GetRecordLastName(sRecord))
            mvarRecords(x).SetRecordHome(sRecord, mvarRecords(x + 1).GetRecordHome(sRecord))
            mvarRecords(x).SetRecordOpp(sRecord, mvarRecords(x + 1).GetRecordOpp(sRecord))
            mvarRecords(x).SetRecordTeam(sRecord, mvarRecords(x + 1).GetRecordTeam(sRecord))
            mvarRecords(x).SetRecordValue(sRecord, mvarRecords(x + 1).GetRecordValue(sRecord))
            mvarRecords(x).SetRecordYear(sRecord, mvarRecords(x + 1).GetRecordYear(sRecord))
        Next x
    End Sub

    Public Sub OrderRecords(ByVal sRecord As String)

        For x = 1 To 30
            For y = 1 To 29
                ' Bubble sort, highest value first, over slots 1 to 30; equal values are not
                ' swapped, so ties keep their order, and 5 then 9 in slots 1 and 2 becomes 9 then
                ' 5. Slot 0 holds the upper entry during each swap, so whatever it held before is
                ' lost.
                If mvarRecords(y).GetRecordValue(sRecord) < mvarRecords(y + 1).GetRecordValue(sRecord) Then
                    ' Move them
                    mvarRecords(0).SetRecordFirstName(sRecord, mvarRecords(y).GetRecordFirstName(sRecord))
                    mvarRecords(0).SetRecordLastName(sRecord, mvarRecords(y).GetRecordLastName(sRecord))
                    mvarRecords(0).SetRecordHome(sRecord, mvarRecords(y).GetRecordHome(sRecord))
                    mvarRecords(0).SetRecordOpp(sRecord, mvarRecords(y).GetRecordOpp(sRecord))
                    mvarRecords(0).SetRecordTeam(sRecord, mvarRecords(y).GetRecordTeam(sRecord))
                    mvarRecords(0).SetRecordValue(sRecord, mvarRecords(y).GetRecordValue(sRecord))
                    mvarRecords(0).SetRecordYear(sRecord, mvarRecords(y).GetRecordYear(sRecord))
                    mvarRecords(y).SetRecordFirstName(sRecord, mvarRecords(y + 1).GetRecordFirstName(sRecord))
                    mvarRecords(y).SetRecordLastName(sRecord, mvarRecords(y + 1).GetRecordLastName(sRecord))
                    mvarRecords(y).SetRecordHome(sRecord, mvarRecords(y + 1).GetRecordHome(sRecord))
                    mvarRecords(y).SetRecordOpp(sRecord, mvarRecords(y + 1).GetRecordOpp(sRecord))
                    mvarRecords(y).SetRecordTeam(sRecord, mvarRecords(y + 1).GetRecordTeam(sRecord))
                    mvarRecords(y).SetRecordValue(sRecord, mvarRecords(y + 1).GetRecordValue(sRecord))
                    mvarRecords(y).SetRecordYear(sRecord, mvarRecords(y + 1).GetRecordYear(sRecord))
                    mvarRecords(y + 1).SetRecordFirstName(sRecord, mvarRecords(0).GetRecordFirstName(sRecord))
                    mvarRecords(y + 1).SetRecordLastName(sRecord, mvarRecords(0).GetRecordLastName(sRecord))
                    mvarRecords(y + 1).SetRecordHome(sRecord, mvarRecords(0).GetRecordHome(sRecord))
                    mvarRecords(y + 1).SetRecordOpp(sRecord, mvarRecords(0).GetRecordOpp(sRecord))
                    mvarRecords(y + 1).SetRecordTeam(sRecord, mvarRecords(0).GetRecordTeam(sRecord))
                    mvarRecords(y + 1).SetRecordValue(sRecord, mvarRecords(0).GetRecordValue(sRecord))
                    mvarRecords(y + 1).SetRecordYear(sRecord, mvarRecords(0).GetRecordYear(sRecord))
                End If
            Next y
        Next x
    End Sub
End Class
