Imports System.ComponentModel

<TestFixture>
Public Class ExporterTests

    ''' <summary>
    ''' Runs Exporter.DoProc in the host as the forms' DoWork does, with the reporting worker as
    ''' sender.
    ''' </summary>
    Friend Shared Function Export(ByVal host As TestHost) As Boolean
        ' WorkerReportsProgress is True because ReportProgress throws on a worker without it. The
        ' worker is never started, and the argument is Nothing because the export takes no folder.
        Using exp As New Exporter
            exp.ConnectionString = host.Use()
            Dim worker As New BackgroundWorker With {.WorkerReportsProgress = True}
            Return exp.DoProc(worker, New DoWorkEventArgs(Nothing))
        End Using
    End Function

    <Test>
    Public Sub DoProc_WritesTheFlag21CategoriesAndThePointsOfNoPropertyWithTheirFiles()
        Using host As New TestHost
            host.AddExampleData()
            ' A stale image in the output folder must be gone after the export, so each export
            ' starts from a cleared output.
            host.WriteFile("localinfo/output/img/9.jpg", "left by an earlier export")

            Assert.That(Export(host), [Is].True)

            Using xml As New XmlData
                xml.FilePath = SharedParameter.GetLocalinfoOutputPath()
                xml.Read()
                Assert.That(xml.NumberString, [Is].EqualTo(SharedParameter.VersionNumber))
                ' Of the example data, only the two flag-21 categories and the two points with
                ' 物件ID 0 are written; the flag-5 category and the point of property 7 are left
                ' out.
                Assert.That(xml.CategoryData.Select("切替フラグ = 21").Length, [Is].EqualTo(2))
                Assert.That(xml.CategoryData.Rows.Count, [Is].EqualTo(2))
                Assert.That(xml.LocalinfoData.Select("物件ID = 0").Length, [Is].EqualTo(2))
                Assert.That(xml.LocalinfoData.Rows.Count, [Is].EqualTo(2))
                ' The latitude comes back from data.xml as the same Double, 35.123456.
                Assert.That(xml.LocalinfoData.Rows(0)("緯度"), [Is].EqualTo(35.123456))
            End Using
            ' 番号 0 and 2 give point1 and point3; the flag-5 icon, the property's image and the
            ' earlier export's file are not there.
            Assert.That(host.Files("localinfo/output/ico"), [Is].EqualTo({"point1.png", "point3.gif"}))
            ' Images keep their point IDs, 1 and 2; 3.jpg belongs to the property point and is not
            ' exported.
            Assert.That(host.Files("localinfo/output/img"), [Is].EqualTo({"1.jpg", "2.jpg"}))
            ' One 開始 row and one 終了 row are logged per run.
            Assert.That(host.LogRows(), [Is].EqualTo({"地域情報エクスポート|開始", "地域情報エクスポート|終了"}))
        End Using
    End Sub

    <Test>
    Public Sub DoProc_StopsWhenNothingIsSelected()
        Using host As New TestHost
            ' The only data here is a flag-5 category and a point of property 7, so both
            ' selections are empty.
            host.Execute("INSERT INTO ランクマスタ VALUES (5,3,1,'他分類'); INSERT INTO 緯度経度マスタ (物件ID,名称) VALUES (7,'物件付き')")

            Dim ex As Exception = Assert.Throws(Of Exception)(Sub() Export(host))

            ' Nothing selected is an exception whose message holds the full-width "０件". Nothing is
            ' written to output, and 終了 is still logged.
            Assert.That(ex.Message, Does.Contain("０件"))
            Assert.That(host.Files("localinfo/output"), [Is].Empty)
            Assert.That(host.LogRows(), [Is].EqualTo({"地域情報エクスポート|開始", "地域情報エクスポート|終了"}))
        End Using
    End Sub

    <Test>
    Public Sub XmlData_WritesAgainAfterAWrite()
        Using host As New TestHost, xml As New XmlData
            xml.FilePath = host.Folder & "/"
            xml.CategoryData = New DataTable()
            xml.LocalinfoData = New DataTable()
            ' A second Write on the same object must also succeed.
            xml.Write()

            Assert.That(xml.Write(), [Is].True)
        End Using
    End Sub

End Class
