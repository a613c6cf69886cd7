' Stand-in for System.Data.OleDb over SQLite. The Jet engine is not here, and Mono's OleDb throws
' NotImplementedException on every member. Declared in System.Data.OleDb so that these classes win
' over System.Data's; they hold only the members that Localinfo calls and hand the SQL as it is to
' Mono.Data.Sqlite.

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Opens the Data Source file of a Jet connection string as an SQLite database. A missing file
    ''' is refused, as the Jet engine refuses it; the password is not used.
    ''' </summary>
    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Inner As Global.Mono.Data.Sqlite.SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim jet As New Common.DbConnectionStringBuilder()
            jet.ConnectionString = connectionString
            Dim sqlite As New Global.Mono.Data.Sqlite.SqliteConnectionStringBuilder()
            ' Native SQLite does not take the '\' of the code's paths.
            sqlite.DataSource = CStr(jet("Data Source")).Replace("\", "/")
            sqlite.FailIfMissing = True
            Inner = New Global.Mono.Data.Sqlite.SqliteConnection(sqlite.ConnectionString)
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(Inner.CreateCommand())
        End Function

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Inner.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _inner As Global.Mono.Data.Sqlite.SqliteCommand

        Public ReadOnly Parameters As OleDbParameterCollection

        Friend Sub New(ByVal inner As Global.Mono.Data.Sqlite.SqliteCommand)
            _inner = inner
            Parameters = New OleDbParameterCollection(inner.Parameters)
        End Sub

        Public Property CommandType As CommandType
            Get
                Return _inner.CommandType
            End Get
            Set(ByVal value As CommandType)
                _inner.CommandType = value
            End Set
        End Property

        ''' <summary>
        ''' Jet's SELECT @@IDENTITY is SQLite's last_insert_rowid(); any other SQL stays as it is.
        ''' </summary>
        Public Property CommandText As String
            Get
                Return _inner.CommandText
            End Get
            Set(ByVal value As String)
                _inner.CommandText = If(value = "SELECT @@IDENTITY", "SELECT last_insert_rowid()", value)
            End Set
        End Property

        Public WriteOnly Property Transaction As OleDbTransaction
            Set(ByVal value As OleDbTransaction)
                _inner.Transaction = value.Inner
            End Set
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return _inner.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return _inner.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _inner.Dispose()
        End Sub

    End Class

    Public Class OleDbParameterCollection

        Private ReadOnly _inner As Global.Mono.Data.Sqlite.SqliteParameterCollection

        Friend Sub New(ByVal inner As Global.Mono.Data.Sqlite.SqliteParameterCollection)
            _inner = inner
        End Sub

        ''' <summary>
        ''' OLE DB binds '?' by position, whatever the name, so the value goes in unnamed.
        ''' </summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Dim parameter As New Global.Mono.Data.Sqlite.SqliteParameter()
            parameter.Value = value
            _inner.Add(parameter)
        End Sub

        Public Sub Clear()
            _inner.Clear()
        End Sub

    End Class

    Public Class OleDbTransaction

        Friend ReadOnly Inner As Global.Mono.Data.Sqlite.SqliteTransaction

        Friend Sub New(ByVal inner As Global.Mono.Data.Sqlite.SqliteTransaction)
            Me.Inner = inner
        End Sub

        Public Sub Commit()
            Inner.Commit()
        End Sub

        Public Sub Rollback()
            Inner.Rollback()
        End Sub

    End Class

End Namespace
