' Stand-in for the ElectricUI framework's SQLite data access, over System.Data.SQLite.
' Every statement commits at once (no open transaction) and no lock is held between calls, so
' several instances can stay open on one file and other code reads the writes right away.
Namespace ElectricUI.Au.DataAccess

    ''' <summary>One named parameter ("@Name") of a prepared statement.</summary>
    Public Class insertParameterSQLite
        Public Property name As String
        Public Property value As Object
    End Class

    Public Class SQLite
        Implements IDisposable

        Private ReadOnly mPath As String
        Private mConn As SQLiteConnection
        Private ReadOnly mLock As New Object

        ''' <summary>Opens the database file (read-write; the two flags are accepted and not needed here).</summary>
        Public Sub New(path As String, Optional a As Boolean = False, Optional b As Boolean = False)
            mPath = LocalPath(path)
            mConn = New SQLiteConnection(New SQLiteConnectionStringBuilder With {.DataSource = mPath}.ConnectionString)
            mConn.Open()
            Using cmd As New SQLiteCommand("PRAGMA busy_timeout=30000", mConn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public ReadOnly Property Connection As SQLiteConnection
            Get
                Return mConn
            End Get
        End Property

        ''' <summary>One dictionary per row, keyed by column name or alias; NULL is DBNull.Value.</summary>
        Public Function loadDataListSQL(sql As String) As List(Of Dictionary(Of String, Object))
            Dim rows As New List(Of Dictionary(Of String, Object))
            SyncLock mLock
            Using cmd As New SQLiteCommand(sql, mConn)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                        For i = 0 To rd.FieldCount - 1
                            row(rd.GetName(i)) = rd.GetValue(i)
                        Next
                        rows.Add(row)
                    End While
                End Using
            End Using
            End SyncLock
            Return rows
        End Function

        ''' <summary>Runs an INSERT/UPDATE with @name parameters; a name given twice binds its last value.</summary>
        Public Function preparedInsert(sql As String, params As List(Of insertParameterSQLite), Optional x As Object = Nothing) As Integer
            Return Run(sql, params)
        End Function

        Public Function executeSQL(sql As String, Optional params As List(Of insertParameterSQLite) = Nothing) As Integer
            Return Run(sql, params)
        End Function

        ''' <summary>Copies the database to path and returns a handle on the copy (the same file when path is this one).</summary>
        Public Function saveAs(path As String, b As Boolean) As SQLite
            Dim target = LocalPath(path)
            If Not String.Equals(IO.Path.GetFullPath(target), IO.Path.GetFullPath(mPath), StringComparison.OrdinalIgnoreCase) Then
                Using dest As New SQLiteConnection("Data Source=" & target)
                    dest.Open()
                    mConn.BackupDatabase(dest, "main", "main", -1, Nothing, 0)
                End Using
            End If
            Return New SQLite(target)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mConn IsNot Nothing Then
                mConn.Dispose()
                mConn = Nothing
            End If
        End Sub

        Private Function Run(sql As String, params As List(Of insertParameterSQLite)) As Integer
            SyncLock mLock
            Using cmd As New SQLiteCommand(sql, mConn)
                If params IsNot Nothing Then
                    Dim last As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For Each p In params
                        last(p.name) = p.value
                    Next
                    For Each kv In last
                        cmd.Parameters.AddWithValue(kv.Key, If(kv.Value, DBNull.Value))
                    Next
                End If
                Return cmd.ExecuteNonQuery()
            End Using
            End SyncLock
        End Function

        ''' <summary>The native library does not see MONO_IOMAP: turn backslashes into this system's separator.</summary>
        Private Shared Function LocalPath(path As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then path = path.Replace("\"c, "/"c)
            Return path
        End Function
    End Class

End Namespace
