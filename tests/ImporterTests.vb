Imports System.ComponentModel

<TestFixture>
Public Class ImporterTests

    ''' <summary>
    ''' Runs Importer.DoProc in the target as the forms' DoWork does, with the source
    ''' installation's folder as the worker's argument; the worker is asked to cancel when it
    ''' reports cancelAt.
    ''' </summary>
    Private Shared Function Import(ByVal target As TestHost, ByVal source As TestHost, Optional ByVal cancelAt As String = Nothing) As Boolean
        ' The worker is never started, so ReportProgress raises ProgressChanged on this thread.
        ' The cancel request is therefore already set when DoProc goes on to its next check.
        Using imp As New Importer
            imp.ConnectionString = target.Use()
            Dim worker As New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
            AddHandler worker.ProgressChanged, Sub(sender, e) If CStr(e.UserState) = cancelAt Then worker.CancelAsync()
            ' The source installation's folder is passed with the trailing "\" that the program's
            ' own paths carry.
            Return imp.DoProc(worker, New DoWorkEventArgs(source.Folder & "\"))
        End Using
    End Function

    ''' <summary>
    ''' Flag-21 categories 番号 0 and 1 and one of flag 5; points ID 1, 2 and 4 of 物件ID 0 and ID 3
    ''' of a property; their icons and images.
    ''' </summary>
    Private Shared Sub AddTargetData(ByVal target As TestHost)
        ' The flag-5 category and the point of property 9 must survive an import; the other three
        ' points and both flag-21 categories are the ones it replaces.
        target.Execute("INSERT INTO ランクマスタ VALUES (21,0,1,'旧学校'), (21,1,2,'旧公園'), (5,3,1,'他分類');" &
                       "INSERT INTO 緯度経度マスタ (物件ID,名称,会員公開) VALUES (0,'旧1',0), (0,'旧2',0), (9,'物件9',0), (0,'旧4',0)")
        target.WriteFile("B_Html/option/point1.png", "old icon 0")
        target.WriteFile("B_Html/option/point2.gif", "old icon 1")
        target.WriteFile("B_Html/option/point4.png", "old icon of flag 5")
        ' Images 1 to 4 are one per point, and 3.jpg belongs to property 9.
        For Each id As String In {"1", "2", "3", "4"}
            target.WriteFile("B_Html/9/" & id & ".jpg", "old image " & id)
        Next
    End Sub

    ''' <summary>
    ''' These are the untouched target's rows in AllRows' layout, used to prove that a failed or
    ''' cancelled import changed nothing.
    ''' </summary>
    Private Shared ReadOnly TargetRows As String() = {"5|3|1|他分類", "21|0|1|旧学校", "21|1|2|旧公園", "1|0|旧1|0", "2|0|旧2|0", "3|9|物件9|0", "4|0|旧4|0"}

    Private Shared Function AllRows(ByVal target As TestHost) As List(Of String)
        ' Sorting by 切替フラグ puts the flag-5 row before the flag-21 rows, and points follow in ID
        ' order.
        Dim rows As List(Of String) = target.Rows("SELECT * FROM ランクマスタ ORDER BY 切替フラグ, 番号")
        rows.AddRange(target.Rows("SELECT ID, 物件ID, 名称, 会員公開 FROM 緯度経度マスタ ORDER BY ID"))
        Return rows
    End Function

    <Test>
    Public Sub DoProc_ReplacesTheAreaInformationAndKeepsABackup()
        Using source As New TestHost, target As New TestHost
            source.AddExampleData()
            Assert.That(ExporterTests.Export(source), [Is].True)
            AddTargetData(target)

            ' Worked case: the target's highest ID is 4, so A小学校 and B病院 come in as 5 and 6. 旧1,
            ' 旧2 and 旧4 are deleted, the flag-21 categories become the source's 番号 0 and 2, and
            ' 他分類 and 物件9 are kept.
            Assert.That(Import(target, source), [Is].True)

            ' The points get new IDs after the target's own; 会員公開 comes over from a V6 export.
            Assert.That(AllRows(target), [Is].EqualTo({"5|3|1|他分類", "21|0|1|学校", "21|2|2|病院", "3|9|物件9|0", "5|0|A小学校|1", "6|0|B病院|1"}))
            ' Source images 1.jpg and 2.jpg are renamed to the new IDs, 5.jpg and 6.jpg. The
            ' removed points' images go, and property 9's 3.jpg stays.
            Assert.That(target.Files("B_Html/9"), [Is].EqualTo({"3.jpg", "5.jpg", "6.jpg"}))
            Assert.That(target.ReadFile("B_Html/9/5.jpg"), [Is].EqualTo("image 1"))
            Assert.That(target.ReadFile("B_Html/9/6.jpg"), [Is].EqualTo("image 2"))
            ' An icon file is numbered 番号 + 1: 番号 0 overwrites point1.png, 番号 2 adds point3.gif,
            ' and old 番号 1's point2.gif is removed. Flag 5's point4.png is untouched.
            Assert.That(target.Files("B_Html/option"), [Is].EqualTo({"point1.png", "point3.gif", "point4.png"}))
            Assert.That(target.ReadFile("B_Html/option/point1.png"), [Is].EqualTo("icon 0"))
            Assert.That(target.ReadFile("B_Html/option/point4.png"), [Is].EqualTo("old icon of flag 5"))

            ' The backup holds data.xml, a copy of the database, and exactly the old files that
            ' were replaced or removed: icons of 番号 0 and 1, and images 1, 2 and 4.
            Assert.That(target.Files("localinfo/backup"), [Is].EqualTo({"data.xml"}))
            Assert.That(target.Files("localinfo/backup/B_db"), [Is].EqualTo({SharedParameter.DatabaseName}))
            Assert.That(target.Files("localinfo/backup/B_Html/option"), [Is].EqualTo({"point1.png", "point2.gif"}))
            Assert.That(target.Files("localinfo/backup/B_Html/9"), [Is].EqualTo({"1.jpg", "2.jpg", "4.jpg"}))
            Assert.That(target.LogRows(), [Is].EqualTo({"地域情報インポート|開始", "地域情報インポート|終了"}))
        End Using
    End Sub

    <Test>
    Public Sub DoProc_RollsBackRowsAndFilesWhenAStepFails()
        Using source As New TestHost, target As New TestHost
            source.AddExampleData()
            ExporterTests.Export(source)
            AddTargetData(target)
            ' Both icons and the first image (NewID 5) are copied in; copying the second image to
            ' 6.jpg then fails on these folders.
            IO.Directory.CreateDirectory(IO.Path.Combine(target.Folder, "B_Html", "9", "6.jpg", "2.jpg"))

            ' After the failed copy, the database rows are rolled back and every set-aside file
            ' returns with its old content. 5.jpg, already copied in, is removed, and 終了 is still
            ' logged.
            Assert.That(Sub() Import(target, source), Throws.Exception)

            Assert.That(AllRows(target), [Is].EqualTo(TargetRows))
            Assert.That(target.Files("B_Html/option"), [Is].EqualTo({"point1.png", "point2.gif", "point4.png"}))
            Assert.That(target.ReadFile("B_Html/option/point1.png"), [Is].EqualTo("old icon 0"))
            Assert.That(target.Files("B_Html/9"), [Is].EqualTo({"1.jpg", "2.jpg", "3.jpg", "4.jpg"}))
            Assert.That(target.ReadFile("B_Html/9/1.jpg"), [Is].EqualTo("old image 1"))
            Assert.That(target.LogRows(), [Is].EqualTo({"地域情報インポート|開始", "地域情報インポート|終了"}))
        End Using
    End Sub

    <Test>
    Public Sub DoProc_ChangesNothingWhenCancelledBeforeTheFilesAreSetAside()
        Using source As New TestHost, target As New TestHost
            source.AddExampleData()
            ExporterTests.Export(source)
            AddTargetData(target)

            ' Cancelling at the data-import message returns False rather than throwing, and leaves
            ' both rows and images as they were.
            Assert.That(Import(target, source, "地域情報データを取り込み中です．．．"), [Is].False)

            Assert.That(AllRows(target), [Is].EqualTo(TargetRows))
            Assert.That(target.Files("B_Html/9"), [Is].EqualTo({"1.jpg", "2.jpg", "3.jpg", "4.jpg"}))
        End Using
    End Sub

    <Test>
    Public Sub DoProc_KeepsTheImportedFilesWhenAnOldFileCannotBeDeletedAfterTheCommit()
        Using source As New TestHost, target As New TestHost
            source.AddExampleData()
            ExporterTests.Export(source)
            AddTargetData(target)
            ' A set-aside icon left by an earlier import, locked, so CommitFiles cannot delete it.
            target.WriteFile("B_Html/option/@@@point9.png", "locked")
            Dim locked As String = IO.Path.Combine(target.Folder, "B_Html", "option", "@@@point9.png")
            ' chattr +i makes the file undeletable even by its owner on Linux. The Finally clears
            ' the flag so the host folder can still be deleted.
            Diagnostics.Process.Start("chattr", "+i """ & locked & """").WaitForExit()
            Try
                Assert.That(Sub() Import(target, source), Throws.Exception)
            Finally
                Diagnostics.Process.Start("chattr", "-i """ & locked & """").WaitForExit()
            End Try

            ' The failure comes after the commit, so the imported rows and files stay in place and
            ' nothing is rolled back.
            Assert.That(AllRows(target), [Is].EqualTo({"5|3|1|他分類", "21|0|1|学校", "21|2|2|病院", "3|9|物件9|0", "5|0|A小学校|1", "6|0|B病院|1"}))
            Assert.That(target.ReadFile("B_Html/9/5.jpg"), [Is].EqualTo("image 1"))
            Assert.That(target.ReadFile("B_Html/9/6.jpg"), [Is].EqualTo("image 2"))
            Assert.That(target.ReadFile("B_Html/option/point1.png"), [Is].EqualTo("icon 0"))
        End Using
    End Sub

    <Test>
    Public Sub DoProc_WritesMemberOpenAs0FromAVersion5Export()
        Using source As New TestHost, target As New TestHost
            source.AddExampleData()
            ExporterTests.Export(source)
            Using xml As New XmlData
                xml.FilePath = SharedParameter.GetLocalinfoOutputPath()
                xml.Read()
                ' Rewriting the version as "5" makes the import treat this data as a version 5
                ' export.
                xml.VersionData.Rows(0)("number") = "5"
                xml.Write()
            End Using

            Import(target, source)

            ' With a version 5 export, 会員公開 is written as 0 even though the source points had 1.
            Assert.That(target.Rows("SELECT 名称, 会員公開 FROM 緯度経度マスタ"), [Is].EqualTo({"A小学校|0", "B病院|0"}))
        End Using
    End Sub

    <Test>
    Public Sub DoProc_KeepsTheCategoriesWhenTheExportHasNone()
        Using source As New TestHost, target As New TestHost
            ' The source has one point and no categories at all.
            source.Execute("INSERT INTO 緯度経度マスタ (物件ID,名称,会員公開) VALUES (0,'新1',1)")
            ExporterTests.Export(source)
            AddTargetData(target)

            Import(target, source)

            ' With no categories in the export, the target's flag-21 categories are kept while the
            ' points are still replaced; 新1 gets ID 5, after the target's 4.
            Assert.That(AllRows(target), [Is].EqualTo({"5|3|1|他分類", "21|0|1|旧学校", "21|1|2|旧公園", "3|9|物件9|0", "5|0|新1|1"}))
        End Using
    End Sub

End Class
