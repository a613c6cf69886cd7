' Wraps file and folder work that logs a warning and rethrows, case-insensitive file lookup,
' separator padding for path strings, and XML load and save of a settings file with three tables.
' XmlData is the stateful part: FilePath plus SharedParameter.XmlFileName names the file, Read
' fills the three DataTable properties from it, and Write puts them back. Write needs CategoryData
' and LocalinfoData to be set first, either by Read or by the caller. Dispose releases those
' tables.
Option Strict On
Option Explicit On

Imports System.IO
Imports RL3.Utilities

''' <summary>
''' 共通処理クラス
''' </summary>
Public Class SharedProcess

    ''' <summary>
    ''' Does nothing when the source is empty or missing or the destination is empty. Because the
    ''' third argument of File.Copy is True, an existing destination file is overwritten.
    ''' </summary>
    Public Shared Sub CopyFile(srcfile As String, destfile As String)
        Try
            If Not srcfile = String.Empty AndAlso File.Exists(srcfile) AndAlso Not destfile = String.Empty Then

                ' For a bare file name such as "a.txt" GetDirectoryName returns an empty string,
                ' so no folder is created and the file lands relative to the current directory.
                Dim d As String = Path.GetDirectoryName(destfile)
                If d <> String.Empty AndAlso Not Directory.Exists(d) Then
                    Directory.CreateDirectory(d)
                End If

                File.Copy(srcfile, destfile, True)

            End If
        Catch ex As Exception
            ' The exception is logged here and then rethrown, so callers still see the failure.
            Logger.WarnOut("[SharedProcess][CopyFile]->Exception", ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same guard and folder creation as CopyFile. The old destination is deleted first
    ''' because File.Move throws when the target already exists.
    ''' </summary>
    Public Shared Sub MoveFile(srcfile As String, destfile As String)
        Try
            If Not srcfile = String.Empty AndAlso File.Exists(srcfile) AndAlso Not destfile = String.Empty Then

                Dim d As String = Path.GetDirectoryName(destfile)
                If d <> String.Empty AndAlso Not Directory.Exists(d) Then
                    Directory.CreateDirectory(d)
                End If

                If File.Exists(destfile) Then
                    File.Delete(destfile)
                End If

                File.Move(srcfile, destfile)

            End If
        Catch ex As Exception
            Logger.WarnOut("[SharedProcess][MoveFile]->Exception", ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full path of a file in path whose name matches the pattern regex and whose name
    ''' without extension equals match, both compared ignoring case. The loop never breaks, so with
    ''' several hits the last one listed wins. On an error such as a missing folder, the error is
    ''' logged and the result found so far is returned, which is empty if nothing matched. Example:
    ''' with pattern "\.xml$" and match "conf", the file "CONF.XML" is returned.
    ''' </summary>
    Public Shared Function FindFile(path As String, pattern As String, match As String) As String

        Dim rc As String = String.Empty

        Try
            For Each file As String In Directory.GetFiles(path)
                If Text.RegularExpressions.Regex.IsMatch(IO.Path.GetFileName(file), pattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    If String.Compare(IO.Path.GetFileNameWithoutExtension(file), match, True) = 0 Then
                        rc = file
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WarnOut("[SharedProcess][FindFile]->Exception", ex)
        End Try

        Return rc

    End Function

    ''' <summary>
    ''' 指定されたパスが存在しない場合は、作成します。
    ''' 指定されたパスが存在する場合は、内容を削除します。
    ''' </summary>
    ''' <returns>作成した場合return True</returns>
    Public Shared Function CleanFolder(path As String) As Boolean
        ' Recreates path as an empty folder. The result is always True, and any error is rethrown
        ' instead of returning False.
        Logger.DebugOut("[SharedProcess][CleanFolder]")
        Try
            If Directory.Exists(path) Then
                Dim di As New DirectoryInfo(path)
                ' Read-only files would make the recursive Delete fail, so the attribute is
                ' cleared on the whole tree first.
                RemoveReadonlyAttribute(di)
                di.Delete(True)
            End If
            Directory.CreateDirectory(path)
            Return True
        Catch ex As Exception
            Logger.WarnOut("[SharedProcess][CleanFolder]->Exception", ex)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Walks the tree depth-first. Setting Normal replaces every attribute on the item, not only
    ''' ReadOnly.
    ''' </summary>
    Public Shared Sub RemoveReadonlyAttribute(dirInfo As DirectoryInfo)
        '読み取り専用属性がある時は、読み取り専用属性を外す
        If (dirInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            dirInfo.Attributes = FileAttributes.Normal
        End If
        'ディレクトリ内のすべてのファイルとサブディレクトリに対して処理を行う
        '再帰的に処理する
        'ファイルの読み取り専用属性をはずす
        For Each f As FileInfo In dirInfo.GetFiles()
            If (f.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                f.Attributes = FileAttributes.Normal
            End If
        Next
        '再帰的に探索する
        For Each d As DirectoryInfo In dirInfo.GetDirectories()
            RemoveReadonlyAttribute(d)
        Next
    End Sub

End Class

Public Class Utilities

    ''' <summary>
    ''' Example: ("dir", "\") returns "\dir", while "\dir" comes back unchanged.
    ''' </summary>
    Public Shared Function AddBackslashStartsWith(str As String, separator As String) As String
        If Not str.StartsWith(separator) Then
            str = separator & str
        End If
        Return str
    End Function

    Public Shared Function RemoveBackslashStartsWith(str As String, separator As String) As String
        If str.StartsWith(separator) Then
            ' Strips exactly one leading character, so it matches the separator length only for
            ' single-character separators.
            str = str.Remove(0, 1)
        End If
        Return str
    End Function

    ''' <summary>
    ''' Example: ("C:\data", "\") returns "C:\data\". This is useful before concatenating a file
    ''' name, as Read and Write do with FilePath.
    ''' </summary>
    Public Shared Function AddBackslashEndsWith(str As String, separator As String) As String
        If Not str.EndsWith(separator) Then
            str &= separator
        End If
        Return str
    End Function

    Public Shared Function RemoveBackslashEndsWith(str As String, separator As String) As String
        If str.EndsWith(separator) Then
            ' Removes only one trailing character, so "C:\data\\" becomes "C:\data\".
            str = str.Substring(0, str.Length - 1)
        End If
        Return str
    End Function

End Class

#Region "ParallelConfigure"

''' <summary>
''' Parallel configureファイル操作クラス
''' </summary>
Public Class XmlData : Implements IDisposable

#Region " IDisposable Support "

    Private disposedValue As Boolean

    ''' <summary>
    ''' Each table is disposed at most once, guarded by disposedValue. The disposing flag does not
    ''' change what is released.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If Not Me.VersionData Is Nothing Then
                Me.VersionData.Dispose()
            End If
            If Not Me.CategoryData Is Nothing Then
                Me.CategoryData.Dispose()
            End If
            If Not Me.LocalinfoData Is Nothing Then
                Me.LocalinfoData.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "定数定義"
    ''' <summary>
    ''' These names are used when matching tables in Read, ignoring case, and as the table names
    ''' written by Write.
    ''' </summary>
    Protected _versionTableName As String = "version"
    Protected _categoryTableName As String = "category"
    Protected _localinfoTableName As String = "localinfo"

#End Region

#Region "プロパティー定義"

    Property VersionData As DataTable = Nothing

    Property CategoryData As DataTable = Nothing

    Property LocalinfoData As DataTable = Nothing

    Property FilePath As String = String.Empty

    ''' <summary>
    ''' Reads the symbol column of the first version row. A null table, no rows, or a missing column
    ''' all yield an empty string.
    ''' </summary>
    ReadOnly Property SymbolString As String
        Get
            Dim dt As DataTable = Me.VersionData
            Dim rc As String = String.Empty
            Try
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    rc = dt.Rows(0)("symbol").ToString()
                End If
                Return rc
            Catch
                Return rc
            End Try
        End Get
    End Property

    ReadOnly Property NumberString As String
        Get
            Dim dt As DataTable = Me.VersionData
            Dim rc As String = String.Empty
            Try
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    rc = dt.Rows(0)("number").ToString()
                End If
                Return rc
            Catch
                Return rc
            End Try
        End Get
    End Property

    ReadOnly Property DatetimeString As String
        Get
            Dim dt As DataTable = Me.VersionData
            Dim rc As String = String.Empty
            Try
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    rc = dt.Rows(0)("datetime").ToString()
                End If
                Return rc
            Catch
                Return rc
            End Try
        End Get
    End Property
#End Region

#Region "メソッド定義"

    Public Function HasData() As Boolean
        Logger.DebugOut("[XmlData][HasData]")
        Try
            ' A table that is still Nothing raises a NullReferenceException, which is caught, so
            ' the result is False.
            If Me.CategoryData.Rows.Count > 0 OrElse Me.LocalinfoData.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Read() As Boolean
        Logger.DebugOut("[XmlData][Read]")
        Try
            'ファイルの存在チェック
            Dim xmlFile As String = Me.FilePath & SharedParameter.XmlFileName
            If xmlFile = String.Empty Then
                Throw New ArgumentException
            End If
            If Not File.Exists(xmlFile) Then
                Throw New FileNotFoundException
            End If
            'ファイルの読み込み
            Using ds As New DataSet()
                ds.ReadXml(xmlFile)
                For Each dt As DataTable In ds.Tables
                    Select Case dt.TableName.ToLower
                        Case Me._versionTableName.ToLower
                            ' Copy detaches each table from the temporary DataSet, which is
                            ' disposed at End Using. This also lets Write add the tables to
                            ' another DataSet later. Tables with any other name are ignored, and a
                            ' table missing from the file leaves the matching property unchanged.
                            Me.VersionData = dt.Copy()
                        Case Me._categoryTableName.ToLower
                            Me.CategoryData = dt.Copy()
                        Case Me._localinfoTableName.ToLower
                            Me.LocalinfoData = dt.Copy()
                        Case Else
                    End Select
                Next
            End Using
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Write() As Boolean
        Logger.DebugOut("[XmlData][Write]")
        Try
            'データのチェック
            Dim xmlFile As String = Me.FilePath & SharedParameter.XmlFileName
            ' VersionData may be missing, but the other two tables are required.
            If xmlFile = String.Empty OrElse Me.CategoryData Is Nothing OrElse Me.LocalinfoData Is Nothing Then
                Throw New ArgumentException
            End If

            'バージョン情報テーブル作成
            If Me.VersionData Is Nothing Then
                ' The version row is built only when no version table was read or assigned, so a
                ' version table loaded by Read is written back as it was.
                Me.VersionData = New DataTable()
                Me.VersionData.Columns.Add("symbol", GetType(String))
                Me.VersionData.Columns.Add("number", GetType(String))
                Me.VersionData.Columns.Add("datetime", GetType(String))
                Dim dr As DataRow = Me.VersionData.NewRow
                dr("symbol") = SharedParameter.ApplicationSymbol
                dr("number") = SharedParameter.VersionNumber
                dr("datetime") = DateTime.Now.ToString
                Me.VersionData.Rows.Add(dr)
            End If
            ' The names are reset so that tables built by a caller under any name are written with
            ' the names Read looks for.
            Me.VersionData.TableName = Me._versionTableName
            Me.CategoryData.TableName = Me._categoryTableName
            Me.LocalinfoData.TableName = Me._localinfoTableName

            'ファイルの書き込み
            Using ds As New DataSet()
                ds.DataSetName = SharedParameter.XmlName
                ds.Tables.Add(Me.VersionData)
                ds.Tables.Add(Me.CategoryData)
                ds.Tables.Add(Me.LocalinfoData)
                ' The tables are attached to this DataSet only while it writes; they are taken off
                ' again so that a later Write can add them to a new one.
                ds.WriteXml(xmlFile, XmlWriteMode.WriteSchema)
                ds.Tables.Clear()
            End Using
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class

#End Region
