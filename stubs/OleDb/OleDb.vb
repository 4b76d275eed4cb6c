' Stand-in for the Jet OLE DB provider for Mono, handing on to SQLite (Mono.Data.Sqlite).
' Mono throws NotImplementedException for all of System.Data.OleDb; these source types shadow the
' framework's and carry only the members the library calls. The Jet database named in the
' connection string's Data Source is opened as a SQLite file; provider and password parts are ignored.
' Parameters bind by position (`?`), whatever their names; Jet SQL is rewritten by JetSql.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        LongVarWChar = 203
    End Enum

    Public Class OleDbConnection

        Private ReadOnly _connStr As String
        Friend Inner As SqliteConnection
        Friend ReadOnly OpenReaders As New List(Of OleDbDataReader)

        Public Sub New(connectionString As String)
            _connStr = connectionString
        End Sub

        ' "provider=…;Data Source=dir\file.mdb;…" -> the file dir/file.mdb (which must exist, as for Jet)
        Public Sub Open()
            Dim parts As New DbConnectionStringBuilder()
            parts.ConnectionString = _connStr
            Dim src As Object = Nothing
            If Not parts.TryGetValue("Data Source", src) OrElse CStr(src).Trim() = "" Then
                Throw New InvalidOperationException("The connection string has no Data Source.")
            End If
            Dim path = CStr(src).Trim().Replace("\"c, "/"c)
            ' A missing file raises FileNotFoundException in this stub, whereas Jet reports the
            ' same message as an OleDbException.
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            ' A second Open replaces Inner without closing the earlier SQLite connection, whereas
            ' OleDbConnection.Open throws InvalidOperationException when the connection is already
            ' open.
            Dim b As New SqliteConnectionStringBuilder()
            b.DataSource = path
            b.FailIfMissing = True
            ' Readers left open on an earlier connection must not lock out this one's writes, as in Jet.
            Inner = New SqliteConnection(b.ToString() & ";Journal Mode=WAL")
            Inner.Open()
        End Sub

        ' SQLite refuses DROP TABLE while any statement of the connection is still active.
        Friend Sub CloseReaders()
            For Each r In OpenReaders.ToArray()
                r.Close()
            Next
            OpenReaders.Clear()
        End Sub
    End Class

    Public Class OleDbParameter
        Public ParameterName As String
        Public Value As Object
        Public OleDbType As OleDbType

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly _items As New List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter(parameterName, value)
            _items.Add(p)
            Return p
        End Function

        Public Function Add(parameterName As String, dbType As OleDbType) As OleDbParameter
            Dim p As New OleDbParameter(parameterName, Nothing)
            p.OleDbType = dbType
            _items.Add(p)
            Return p
        End Function

        Friend ReadOnly Property Items As List(Of OleDbParameter)
            Get
                Return _items
            End Get
        End Property
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ' The SQLite command: Jet SQL rewritten, parameters passed unnamed so that they bind by position.
        Friend Function MakeSqliteCommand() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Inner Is Nothing Then
                Throw New InvalidOperationException("The command has no open connection.")
            End If
            If JetSql.IsDropTable(CommandText) Then Connection.CloseReaders()
            Dim c As New SqliteCommand(JetSql.ToSqlite(CommandText), Connection.Inner)
            ' The OleDbType set through Add is never read here, so each value goes to SQLite with
            ' SQLite's own typing, unlike OleDb, where the parameter's OleDbType fixes the type
            ' sent to the provider.
            For Each p In Parameters.Items
                Dim sp As New SqliteParameter()
                sp.Value = If(p.Value, DBNull.Value)
                c.Parameters.Add(sp)
            Next
            Return c
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim c = MakeSqliteCommand()
            Dim r As New OleDbDataReader(c, c.ExecuteReader(), Connection)
            Connection.OpenReaders.Add(r)
            Return r
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using c = MakeSqliteCommand()
                Return c.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using c = MakeSqliteCommand()
                Return c.ExecuteScalar()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader

        Private ReadOnly _cmd As SqliteCommand
        Private ReadOnly _rdr As SqliteDataReader
        Private ReadOnly _con As OleDbConnection

        Friend Sub New(cmd As SqliteCommand, rdr As SqliteDataReader, con As OleDbConnection)
            _cmd = cmd
            _rdr = rdr
            _con = con
        End Sub

        Public Function Read() As Boolean
            Return _rdr.Read()
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _rdr.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return _rdr.GetValue(ordinal)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return _rdr.GetValue(_rdr.GetOrdinal(name))
            End Get
        End Property

        Public Function GetValue(ordinal As Integer) As Object
            Return _rdr.GetValue(ordinal)
        End Function

        Public ReadOnly Property FieldCount As Integer
            Get
                Return _rdr.FieldCount
            End Get
        End Property

        Public Function GetName(ordinal As Integer) As String
            Return _rdr.GetName(ordinal)
        End Function

        Public Function GetFieldType(ordinal As Integer) As Type
            Return _rdr.GetFieldType(ordinal)
        End Function

        Public Sub Close()
            If Not _rdr.IsClosed Then _rdr.Close()
            _cmd.Dispose()
            _con.OpenReaders.Remove(Me)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            ' In this stub Fill needs an open connection and otherwise throws from
            ' MakeSqliteCommand, whereas DbDataAdapter.Fill opens a closed connection itself and
            ' closes it again afterwards.
            Using c = SelectCommand.MakeSqliteCommand(), a As New SqliteDataAdapter(c)
                Return a.Fill(dataTable)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
