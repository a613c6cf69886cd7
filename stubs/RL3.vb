' Stand-in for RL3, the maker's own library, which is not to be had. It holds only the members
' that Localinfo calls: the logger, the Jet connection string helper, the query helper and the
' base form.

Namespace Global.RL3.Utilities

    ''' <summary>
    ''' Appends one time-stamped line, with its level, to LogFilePath for each message at or above
    ''' LogOutLevel. The error mail settings are kept as set; this stand-in sends no mail.
    ''' </summary>
    Public Class Logger

        Public Enum LEVEL
            TRACE
            DEBUG
            INFO
            WARN
            [ERROR]
        End Enum

        Public Shared Property LogFilePath As String = String.Empty
        Public Shared Property LogOutLevel As LEVEL = LEVEL.ERROR

        Public Shared Property ErrorMailSend As Boolean = False
        Public Shared Property ErrorMailsmtpHostName As String = String.Empty
        Public Shared Property ErrorMailtoAddressList As List(Of String) = New List(Of String)
        Public Shared Property ErrorMailfromAddress As String = String.Empty

        ' The workers log from their own threads.
        Private Shared ReadOnly _lock As New Object

        Public Shared Sub DebugOut(ByVal message As String)
            Output(LEVEL.DEBUG, message, Nothing)
        End Sub

        Public Shared Sub InfoOut(ByVal message As String)
            Output(LEVEL.INFO, message, Nothing)
        End Sub

        ''' <summary>
        ''' The three values after the exception are accepted and not written.
        ''' </summary>
        Public Shared Sub WarnOut(ByVal message As String, ByVal ex As Exception, Optional ByVal data As Object = Nothing, Optional ByVal caption As String = "", Optional ByVal number As Integer = 0)
            Output(LEVEL.WARN, message, ex)
        End Sub

        Public Shared Sub ErrorOut(ByVal message As String, ByVal ex As Exception)
            Output(LEVEL.ERROR, message, ex)
        End Sub

        Private Shared Sub Output(ByVal level As LEVEL, ByVal message As String, ByVal ex As Exception)
            If level < LogOutLevel OrElse LogFilePath = String.Empty Then
                Return
            End If
            Dim line As String = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff") & " [" & level.ToString() & "] " & message
            If ex IsNot Nothing Then
                line &= vbCrLf & ex.ToString()
            End If
            SyncLock _lock
                IO.File.AppendAllText(LogFilePath, line & vbCrLf)
            End SyncLock
        End Sub

    End Class

    ''' <summary>
    ''' Builds the Jet OLE DB connection string of an .mdb file and its password.
    ''' </summary>
    Public Class OleDbConnectionStringBuildHelper

        Public Property Database As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property ConnectionString As String = String.Empty

        Public Sub Build()
            Dim builder As New Global.System.Data.Common.DbConnectionStringBuilder()
            builder("Provider") = "Microsoft.Jet.OLEDB.4.0"
            builder("Data Source") = Database
            builder("Jet OLEDB:Database Password") = Password
            ConnectionString = builder.ConnectionString
        End Sub

    End Class

    ''' <summary>
    ''' Runs a SELECT on the shared Connection and gives its rows as a DataTable, filled as a data
    ''' adapter fills one: columns and rows, no keys.
    ''' </summary>
    Public Class OleDbDataHelper

        Public Shared Property Connection As Global.System.Data.OleDb.OleDbConnection

        Public Shared Function SelectQuery(ByVal sql As String) As DataTable
            Dim table As New DataTable()
            Using adapter As New Global.Mono.Data.Sqlite.SqliteDataAdapter(sql, Connection.Inner)
                adapter.Fill(table)
            End Using
            Return table
        End Function

    End Class

End Namespace

Namespace Global.RL3.Windows.Forms

    ''' <summary>
    ''' The forms' common base: a plain Form.
    ''' </summary>
    Public Class BaseForm
        Inherits Global.System.Windows.Forms.Form
    End Class

End Namespace
