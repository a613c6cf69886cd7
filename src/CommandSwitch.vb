' Turns command-line arguments into shared settings and appends usage records to an OLE DB log
' database. CommandSwitch.SetArgs must run before its properties are read. It splits each argument
' into a four-character switch and the rest as its value, then stores the value in the matching
' shared field. dreamLog holds one pending record in shared properties: callers set Action and the
' FunctionArg values, then call Write. Write opens a database whose file name carries the current
' year and month and inserts those values as one row. Both classes keep all their state in Shared
' members, so it is process-wide.
Imports RL3.Utilities
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections.ObjectModel
Imports System.Globalization

''' <summary>
''' コマンドラインスイッチの解析を行う
''' クエリー文字列はここで読み取って加工を行う
''' </summary>
Public Class CommandSwitch
#Region "クラス定数"
    ''' <summary>
    ''' スイッチの文字数
    ''' </summary>
    Protected Const SwitchLength As Int16 = 4

    ''' <summary>
    ''' 値の開始位置(0スタート)
    ''' </summary>
    Protected Const ValueIndex As Int16 = 4

#End Region

#Region "クラス変数"
    ''' <summary>
    ''' 引数の個数
    ''' </summary>
    Protected Shared _count As Integer = Nothing

    ''' <summary>
    ''' 自動更新モード
    ''' Auto:自動更新モードON それ以外:通常(表示する)
    ''' </summary>
    Protected Shared _ctlMode As String = String.Empty

    ''' <summary>
    ''' デバッグモード
    ''' ON:OFF以外はON
    ''' </summary>
    Protected Shared _debugMode As String = String.Empty

    ''' <summary>
    ''' レジストリキー名
    ''' </summary>
    Protected Shared _keyName As String = String.Empty

#End Region

#Region "クラスプロパティ"
    ''' <summary>
    ''' 引数の個数
    ''' </summary>
    Public Shared ReadOnly Property Count() As Integer
        Get
            ' The number of arguments given to the last SetArgs call; before any call it is 0,
            ' since Nothing assigned to an Integer is 0.
            Return _count
        End Get
    End Property

    ''' <summary>
    ''' 自動更新モード
    ''' Auto:自動更新モードON それ以外:通常(表示する)
    ''' </summary>
    Public Shared ReadOnly Property CtlMode() As String
        Get
            ' Empty until SetArgs sees a /cm: switch; the value keeps its original case, because
            ' only the switch part is lowered for matching.
            Return _ctlMode
        End Get
    End Property

    ''' <summary>
    ''' デバッグモード
    ''' ON:OFF以外はON
    ''' </summary>
    Public Shared ReadOnly Property DebugMode() As String
        Get
            ' Set by /dm: and, in DEBUG builds only, also by /cm:; whichever of the two comes
            ' later in the argument list wins.
            Return _debugMode
        End Get
    End Property

    ''' <summary>
    ''' レジストリキー名
    ''' </summary>
    Public Shared ReadOnly Property KeyName() As String
        Get
            ' Empty when no /kn: switch was given, and also when one was given with nothing after
            ' the colon.
            Return _keyName
        End Get
    End Property
#End Region

#Region "クラスパブリックメソッド"
    ''' <summary>
    ''' 引数の解析を行う
    ''' </summary>
    Public Shared Sub SetArgs(ByVal args As ReadOnlyCollection(Of String))
        ' The Try only rethrows, so parsing stops at the first bad argument and the error reaches
        ' the caller, while fields set by earlier arguments stay set.
        Try
            Dim listCount As Integer = args.Count
            _count = listCount

            Dim swtch As String
            Dim value As String

            ' Each argument must be at least four characters: "/kn:ABC" gives switch "/kn:" and
            ' value "ABC", but "/kn" makes Substring throw. A repeated switch overwrites the
            ' earlier value.
            For index As Integer = 0 To listCount - 1
                ' スイッチ文字列を取得する
                swtch = args.Item(index).Substring(0, CommandSwitch.SwitchLength)

                ' 値を取得する
                value = args.Item(index).Substring(CommandSwitch.ValueIndex)

                '解析開始
                Select Case swtch.ToLower
                    ' Matching runs on the lowered switch, so "/KN:" and "/kn:" are treated alike.
                    Case "/kn:"
                        _keyName = value

                    Case "/cm:"
                        _ctlMode = value
#If DEBUG Then
                        ' In DEBUG builds /cm: also sets the debug mode, so a /dm: later in the
                        ' list still overrides it.
                        _debugMode = value
#End If

                    Case "/dm:"
                        _debugMode = value

                    Case Else
                        '定義されていないスイッチに反応
                        Throw New System.ArgumentException
                End Select

            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#End Region

#Region "クラスプライベートメソッド"

#End Region

End Class

''' <summary>
''' Shared buffer for one log record; values persist between Write calls, so a field not reassigned
''' is written again with its previous value.
''' </summary>
Public Class dreamLog

    ''' <summary>
    ''' Runs once before the class is first used: it fixes UserName from SharedParameter.UniqueName
    ''' at that moment and blanks every other field.
    ''' </summary>
    Shared Sub New()
        ApplicationPath = String.Empty
        UserName = SharedParameter.UniqueName
        Action = String.Empty
        FunctionArg01 = String.Empty
        FunctionArg02 = String.Empty
        FunctionArg03 = String.Empty
        FunctionArg04 = String.Empty
        FunctionArg05 = String.Empty
        FunctionArg06 = String.Empty
        FunctionArg07 = String.Empty
        FunctionArg08 = String.Empty
        FunctionArg09 = String.Empty
        FunctionArg10 = String.Empty
    End Sub

    Private Shared _ApplicationPath As String

    Public Shared Property ApplicationPath() As String
        Get
            Return _ApplicationPath
        End Get
        Set(ByVal value As String)
            _ApplicationPath = value
        End Set
    End Property

    Private Shared _UserName As String
    Protected Shared Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property

    Private Shared _Action As String
    Public Shared Property Action() As String
        Get
            Return _Action
        End Get
        Set(ByVal value As String)
            _Action = value
        End Set
    End Property

    Private Shared _FunctionArg01 As String
    Public Shared Property FunctionArg01() As String
        Get
            Return _FunctionArg01
        End Get
        Set(ByVal value As String)
            _FunctionArg01 = value
        End Set
    End Property
    Private Shared _FunctionArg02 As String
    Public Shared Property FunctionArg02() As String
        Get
            Return _FunctionArg02
        End Get
        Set(ByVal value As String)
            _FunctionArg02 = value
        End Set
    End Property
    Private Shared _FunctionArg03 As String
    Public Shared Property FunctionArg03() As String
        Get
            Return _FunctionArg03
        End Get
        Set(ByVal value As String)
            _FunctionArg03 = value
        End Set
    End Property
    Private Shared _FunctionArg04 As String
    Public Shared Property FunctionArg04() As String
        Get
            Return _FunctionArg04
        End Get
        Set(ByVal value As String)
            _FunctionArg04 = value
        End Set
    End Property
    Private Shared _FunctionArg05 As String
    Public Shared Property FunctionArg05() As String
        Get
            Return _FunctionArg05
        End Get
        Set(ByVal value As String)
            _FunctionArg05 = value
        End Set
    End Property
    Private Shared _FunctionArg06 As String
    Public Shared Property FunctionArg06() As String
        Get
            Return _FunctionArg06
        End Get
        Set(ByVal value As String)
            _FunctionArg06 = value
        End Set
    End Property
    Private Shared _FunctionArg07 As String
    Public Shared Property FunctionArg07() As String
        Get
            Return _FunctionArg07
        End Get
        Set(ByVal value As String)
            _FunctionArg07 = value
        End Set
    End Property
    Private Shared _FunctionArg08 As String
    Public Shared Property FunctionArg08() As String
        Get
            Return _FunctionArg08
        End Get
        Set(ByVal value As String)
            _FunctionArg08 = value
        End Set
    End Property
    Private Shared _FunctionArg09 As String
    Public Shared Property FunctionArg09() As String
        Get
            Return _FunctionArg09
        End Get
        Set(ByVal value As String)
            _FunctionArg09 = value
        End Set
    End Property
    Private Shared _FunctionArg10 As String
    Public Shared Property FunctionArg10() As String
        Get
            Return _FunctionArg10
        End Get
        Set(ByVal value As String)
            _FunctionArg10 = value
        End Set
    End Property

    ''' <summary>
    ''' Inserts the current field values as one row and reports success; any failure inside the
    ''' outer Try is logged and returned as False rather than thrown.
    ''' </summary>
    Public Shared Function Write() As Boolean
        Logger.DebugOut("[dreamLog][Write]")

        'APPログを書き込む
        Dim connStringBuilder As New RL3.Utilities.OleDbConnectionStringBuildHelper
        Try
            ' The year-and-month stamp replaces %date% in the configured database name, so each
            ' calendar month writes to its own database file; a name without the marker always
            ' points to the same file.
            Dim tableID As String = DateTime.Now.ToString("yyyyMM", DateTimeFormatInfo.InvariantInfo)
            connStringBuilder.Database = SharedParameter.GetDreamLogPath() + SharedParameter.DreamLogDatabase.Replace("%date%", tableID)
            connStringBuilder.Password = SharedParameter.DreamLogPassword
            connStringBuilder.Build()

            Dim cmd As OleDbCommand = Nothing
            Using cnn As New OleDbConnection(connStringBuilder.ConnectionString)
                Try
                    cnn.Open()
                    cmd = cnn.CreateCommand()
                    cmd.CommandType = CommandType.Text
                    ' OLE DB binds ? placeholders by position, not by name, so these thirteen
                    ' columns must stay in the same order as the values array below.
                    cmd.CommandText = "INSERT INTO LogData ([Date],[User],[Action],[Func01],[Func02],[Func03],[Func04],[Func05],[Func06],[Func07],[Func08],[Func09],[Func10]) " + _
                                                   "VALUES " + _
                                                   " (?,?,?,?,?,?,?,?,?,?,?,?,?)"
                    ' The Date column receives text in yy/MM/dd HH:mm:ss form, formatted with
                    ' invariant culture so separators don't depend on machine settings.
                    Dim values() As String = { _
                                                    DateTime.Now.ToString("yy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo), _
                                                    UserName, _
                                                    Action, _
                                                    FunctionArg01, _
                                                    FunctionArg02, _
                                                    FunctionArg03, _
                                                    FunctionArg04, _
                                                    FunctionArg05, _
                                                    FunctionArg06, _
                                                    FunctionArg07, _
                                                    FunctionArg08, _
                                                    FunctionArg09, _
                                                    FunctionArg10 _
                                                    }
                    For Each paramValue As String In values
                        ' A Nothing field is sent as an empty string, so the row is still inserted
                        ' when some arguments were never set.
                        cmd.Parameters.AddWithValue("?", If(paramValue, String.Empty))
                    Next
                    cmd.ExecuteNonQuery()

                Catch ex As Exception
                    Logger.WarnOut("[dreamLog][Write->Catch]", ex)
                    ' The outer Catch logs this error a second time and returns False; the Finally
                    ' here disposes the command either way, and Using closes the connection.
                    Throw ex
                Finally
                    If cmd IsNot Nothing Then
                        cmd.Dispose()
                    End If
                End Try
            End Using

            Return True

        Catch ex As Exception
            Logger.WarnOut("[dreamLog][Write->Catch]", ex)
            Return False
        Finally
            connStringBuilder = Nothing
        End Try
    End Function

End Class
