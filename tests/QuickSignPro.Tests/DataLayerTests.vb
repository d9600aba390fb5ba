Imports System.IO
Imports Xunit

' The database as Main.Form1_Load joins it: DatabaseManager.CreateQSDB makes the file, DataManagerQS
' fills its tables over a DBILocal, the editors write through ApplyChangesToDB.
Public Class DataLayerTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets its own empty folder under the temp path and creates or upgrades one database
    ''' file there. xUnit builds a new instance for every test, so the constructor and Dispose
    ''' bracket each test. Tests write through one DataManagerQS, then read back through a second
    ''' one from OpenManager. That way only what reached the file is seen.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "qsdata_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The file does not exist until CreateQSDB runs, which the UpgradeDB test relies on.
    ''' </summary>
    Private ReadOnly mDBPath As String = Path.Combine(mDir, "qsp600.vdb3")

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Recursive delete removes the database file with the folder; the GUID name keeps runs
        ' from sharing files.
        Directory.Delete(mDir, True)
    End Sub

    Private Function OpenManager() As QuickSignPro.DataManagerQS
        ' Every call opens a new connection and refills all tables, so a second manager sees only
        ' committed rows.
        Dim dm As New QuickSignPro.DataManagerQS(New CCMServerLib.DBILocal("Data Source=" & mDBPath))
        Dim err As String = ""
        ' FillDataTables reports its failure through err, which becomes the assertion message.
        Assert.True(dm.FillDataTables(err), err)
        Return dm
    End Function

    <Fact>
    Public Sub RowWrittenThroughApplyChangesToDBIsReadBackByANewManager()
        Assert.True(QuickSignPro.DatabaseManager.CreateQSDB(mDBPath).Success)
        Dim dm = OpenManager()
        ' Columns are set by index; column 0 is the primary key that Rows.Find looks up below.
        Dim row As DataRow = dm.DataTablePlayerInfo.Table.NewRow()
        row(0) = "001122334455"
        row(3) = "Lobby"
        row(14) = "Y"c
        dm.DataTablePlayerInfo.Table.Rows.Add(row)
        Dim err As String = ""
        Assert.True(dm.DataTablePlayerInfo.ApplyChangesToDB(err), err)

        Dim back As DataRow = OpenManager().DataTablePlayerInfo.Table.Rows.Find("001122334455")
        Assert.Equal("Lobby", back(3))
        Assert.Equal("Y"c, back(14))
        ' Column 2 was never set on the new row, yet it reads back as 0.
        Assert.Equal(0, back(2))
    End Sub

    <Fact>
    Public Sub ChangedAndDeletedRowsReachTheDatabase()
        QuickSignPro.DatabaseManager.CreateQSDB(mDBPath)
        Dim dm = OpenManager()
        Dim t = dm.DataTableScheduleInfo
        t.Table.Rows.Add("Schedule 1", "old", "<x/>")
        t.Table.Rows.Add("Schedule 2", "gone", "<y/>")
        Dim err As String = ""
        Assert.True(t.ApplyChangesToDB(err), err)
        ' The second ApplyChangesToDB must send both an update (SetData on column 1) and a delete.
        t.SetData(t.Table.Rows.Find("Schedule 1"), 1, "new")
        t.Table.Rows.Find("Schedule 2").Delete()
        Assert.True(t.ApplyChangesToDB(err), err)

        Dim rows = OpenManager().DataTableScheduleInfo.Table.Rows
        ' A single remaining row proves the delete reached the file, not just the in-memory table.
        Assert.Equal(1, rows.Count)
        Assert.Equal("new", rows(0)(1))
    End Sub

    <Fact>
    Public Sub UpgradeDBRunsOverACreatedDatabaseAndNeedsTheFile()
        ' Without the file UpgradeDB returns False rather than creating one.
        Assert.False(QuickSignPro.DatabaseManager.UpgradeDB(mDBPath, "1.1.1.0"))
        QuickSignPro.DatabaseManager.CreateQSDB(mDBPath)
        Assert.True(QuickSignPro.DatabaseManager.UpgradeDB(mDBPath, "1.1.1.0"))
        OpenManager()
    End Sub

    <Fact>
    Public Sub UpgradeDBKeysTheImagesOfAnIdentityKeyedTableByFileName()
        QuickSignPro.DatabaseManager.CreateQSDB(mDBPath)
        ' Replaces tbl_images with a table keyed by an identity file_id, holding one row.
        Using con As New VistaDB.Provider.VistaDBConnection("Data Source=" & mDBPath)
            con.Open()
            Using cmd As New VistaDB.Provider.VistaDBCommand("DROP TABLE tbl_images", con)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "CREATE TABLE tbl_images( file_id int NOT NULL IDENTITY(1,1), file_name varchar(256), file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), PRIMARY KEY (file_id))"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO tbl_images (file_name, file_path) VALUES ('logo.png', '/img/logo.png')"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Assert.True(QuickSignPro.DatabaseManager.UpgradeDB(mDBPath, "1.1.1.0"))
        ' After the upgrade, the row is found by its file_name and column 1 holds its file_path.
        Assert.Equal("/img/logo.png", OpenManager().DataTableImages.Table.Rows.Find("logo.png")(1))
    End Sub
End Class
