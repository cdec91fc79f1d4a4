' Stands in for VistaDB's ADO.NET provider (VistaDB.Provider), which can't be had here: the
' connection, command and data reader members the callers use, handing on to Mono.Data.Sqlite
' over the same file. Only the T-SQL that SQLite reads otherwise is translated: IsNull( becomes
' IfNull(, and a + joining a string literal becomes ||.
Imports System.Data
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace VistaDB.Provider

    Public Class VistaDBConnection
        Implements IDisposable

        Friend ReadOnly Inner As SqliteConnection

        ' connectionString: "Data Source=<file>". A missing file is an error, as with VistaDB.
        Public Sub New(connectionString As String)
            Inner = New SqliteConnection(connectionString & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    Public Class VistaDBCommand
        Implements IDisposable

        Private ReadOnly Inner As SqliteCommand

        Public Sub New(sql As String, conn As VistaDBConnection)
            Inner = New SqliteCommand(ToSqlite(sql), conn.Inner)
        End Sub

        Public Function ExecuteReader(Optional behavior As CommandBehavior = CommandBehavior.Default) As VistaDBDataReader
            Return New VistaDBDataReader(Inner.ExecuteReader(behavior))
        End Function

        Public Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

        ' Translates outside string literals only; the literals sit at the odd indices of the split.
        Private Shared Function ToSqlite(sql As String) As String
            Dim parts As String() = Regex.Split(sql, "('(?:[^']|'')*')")
            For i As Integer = 0 To parts.Length - 1 Step 2
                Dim part As String = Regex.Replace(parts(i), "\bIsNull\s*\(", "IfNull(", RegexOptions.IgnoreCase)
                If i > 0 Then part = Regex.Replace(part, "^(\s*)\+", "$1||")
                If i < parts.Length - 1 Then part = Regex.Replace(part, "\+(\s*)$", "||$1")
                parts(i) = part
            Next
            Return String.Concat(parts)
        End Function

    End Class

    Public Class VistaDBDataReader
        Implements IDisposable

        Private ReadOnly Inner As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            Inner = reader
        End Sub

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return Inner(ordinal)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Inner(name)
            End Get
        End Property

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

End Namespace
