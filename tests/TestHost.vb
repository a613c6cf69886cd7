Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' A host folder laid out by stubs/lay-host.sh in a temporary folder, and what the tests read and
''' write in it.
''' </summary>
Public Class TestHost
    Implements IDisposable

    Public ReadOnly Folder As String

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "localinfo-" & Guid.NewGuid().ToString("N"))
        Dim script As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "lay-host.sh")
        Using process As Diagnostics.Process = Diagnostics.Process.Start("bash", """" & script & """ """ & Folder & """")
            process.WaitForExit()
            Assert.That(process.ExitCode, [Is].EqualTo(0), "lay-host.sh")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Two flag-21 categories (番号 0 and 2) and one of flag 5, two points of 物件ID 0 (ID 1 and 2)
    ''' and one of a property (ID 3), with an icon for each category and an image for each point.
    ''' </summary>
    Public Sub AddExampleData()
        Execute("INSERT INTO ランクマスタ VALUES (21,0,1,'学校'), (21,2,2,'病院'), (5,3,1,'他分類');" &
                "INSERT INTO 緯度経度マスタ (物件ID,緯度,経度,GoogleMap公開,名称,コメント,分類ID,会員公開) VALUES " &
                "(0,35.123456,139.654321,1,'A小学校','近い',0,1), (0,35.2,139.2,0,'B病院','',2,1), (7,35.3,139.3,1,'物件付き','',0,1)")
        WriteFile("B_Html/option/point1.png", "icon 0")
        WriteFile("B_Html/option/point3.gif", "icon 2")
        WriteFile("B_Html/option/point4.png", "icon of flag 5")
        WriteFile("B_Html/9/1.jpg", "image 1")
        WriteFile("B_Html/9/2.jpg", "image 2")
        WriteFile("B_Html/9/3.jpg", "image of a property")
    End Sub

    ''' <summary>
    ''' Makes this the installation that the program runs in, as its forms do on Load, and gives
    ''' the connection string that they build.
    ''' </summary>
    Public Function Use() As String
        SharedParameter.ApplicationPath = Folder & "\"
        Dim builder As New RL3.Utilities.OleDbConnectionStringBuildHelper
        builder.Database = SharedParameter.GetDatabasePath & SharedParameter.DatabaseName
        builder.Password = SharedParameter.DatabasePassword
        builder.Build()
        Return builder.ConnectionString
    End Function

    Public Sub Execute(ByVal sql As String)
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Folder, "B_db", SharedParameter.DatabaseName))
            connection.Open()
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = sql
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The rows of a query on the host database, each as its values joined by "|".
    ''' </summary>
    Public Function Rows(ByVal sql As String) As List(Of String)
        Return Query(Path.Combine(Folder, "B_db", SharedParameter.DatabaseName), sql)
    End Function

    ''' <summary>
    ''' Func01|Func02 of each LogData row of this month's log database.
    ''' </summary>
    Public Function LogRows() As List(Of String)
        Return Query(Path.Combine(Folder, "B_log", "B_2000-" & DateTime.Now.ToString("yyyyMM") & ".log"), "SELECT Func01, Func02 FROM LogData")
    End Function

    ''' <summary>
    ''' Writes a file under the host folder; the relative path is given with "/".
    ''' </summary>
    Public Sub WriteFile(ByVal relativePath As String, ByVal text As String)
        Dim file As String = Path.Combine(Folder, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
    End Sub

    Public Function ReadFile(ByVal relativePath As String) As String
        Return IO.File.ReadAllText(Path.Combine(Folder, relativePath))
    End Function

    ''' <summary>
    ''' The names of the files in a folder under the host folder, sorted.
    ''' </summary>
    Public Function Files(ByVal relativePath As String) As List(Of String)
        Dim names As New List(Of String)
        For Each file As String In Directory.GetFiles(Path.Combine(Folder, relativePath))
            names.Add(Path.GetFileName(file))
        Next
        names.Sort(StringComparer.Ordinal)
        Return names
    End Function

    Private Shared Function Query(ByVal database As String, ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using connection As New SqliteConnection("Data Source=" & database)
            connection.Open()
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = sql
                Using reader As SqliteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        result.Add(String.Join("|", values))
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

End Class
