
''' <summary>
''' Drives agentx's Form1 through its menus and checks the results on disk. AgentxDatabaseTests
''' gives each test a fresh temporary folder and a shown form pointed at a catalogue path in it,
''' then reads the SQLite file directly through Query. AgentxSettingsTests round-trips the form's
''' paths through conf_agentx.xml beside the program. Dialog answers are set beforehand with
''' AnswerDialog, so commands that ask do not block.
''' </summary>
Public Class AgentxDatabaseTests
    Implements IDisposable

    Private ReadOnly dir As String = NewTempDir()
    Private ReadOnly db As String = Path.Combine(dir, "browsex.db")
    Private ReadOnly form As New agentx.Form1

    Public Sub New()
        form.Show()
        form.txtDBFile.Text = db
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub NewDatabaseCreatesTablesAndIndexes()
        form.mnuFileNewDb.PerformClick()

        ' Two tables and ten indexes must exist.
        For Each name In {"File", "Tag", "File_FileID_idx", "File_Length_idx", "File_ObjectID_idx", "File_MD5_idx",
                          "File_LastWriteTime_idx", "File_FullName_idx", "File_Type_idx", "Tag_TagID_idx", "Tag_FileID_idx", "Tag_Value_idx"}
            Assert.Equal(1L, Query(db, "SELECT COUNT(*) FROM sqlite_master WHERE name = '" & name & "'"))
        Next
    End Sub

    <Fact>
    Public Sub NewDatabaseOverExistingFileAsksFirst()
        form.mnuFileNewDb.PerformClick()
        Query(db, "INSERT INTO File (FullName) VALUES ('old')")

        ' Answering No leaves the existing catalogue and its row untouched.
        AnswerDialog(DialogResult.No)
        form.mnuFileNewDb.PerformClick()
        Assert.Equal(1L, Query(db, "SELECT COUNT(*) FROM File"))

        ' Answering Yes replaces it with an empty one.
        AnswerDialog(DialogResult.Yes)
        form.mnuFileNewDb.PerformClick()
        Assert.Equal(0L, Query(db, "SELECT COUNT(*) FROM File"))
    End Sub

    <Fact>
    Public Sub OptimizeShrinksTheFile()
        form.mnuFileNewDb.PerformClick()
        ' 2000 rows, each with 400 hex characters, are inserted and then deleted; SQLite keeps the
        ' freed pages inside the file until it is compacted.
        Query(db, "WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 2000) " &
                  "INSERT INTO File (FullName, Descri) SELECT i, hex(randomblob(200)) FROM n")
        Query(db, "DELETE FROM File")
        Dim before = New FileInfo(db).Length

        form.mnuToolsDbOptimize.PerformClick()

        Assert.True(New FileInfo(db).Length < before)
        Assert.Equal(0L, Query(db, "SELECT COUNT(*) FROM File"))
        ' The last log line is the completion message.
        Assert.Equal("データベースの最適化終了", form.ListBox1.Items(form.ListBox1.Items.Count - 1))
    End Sub
End Class

Public Class AgentxSettingsTests
    ''' <summary>
    ''' Both tests use the same file beside the program, so each one removes it.
    ''' </summary>
    Private ReadOnly confFile As String = Path.Combine(Application.StartupPath, "conf_agentx.xml")

    <Fact>
    Public Sub SettingsAreWrittenOnCloseAndReadAtStart()
        File.Delete(confFile)
        Dim first As New agentx.Form1
        first.Show()
        ' A space in the path and a trailing slash must come back exactly as written.
        first.txtDBFile.Text = "/tmp/a b/x.db"
        first.txtWatchDir.Text = "/tmp/watch"
        first.txtIconCacheDir.Text = "/tmp/icons/"
        first.Close()

        Dim second As New agentx.Form1
        second.Show()
        Assert.Equal("/tmp/a b/x.db", second.txtDBFile.Text)
        Assert.Equal("/tmp/watch", second.txtWatchDir.Text)
        Assert.Equal("/tmp/icons/", second.txtIconCacheDir.Text)
        ' Watching is not checked when the form starts.
        Assert.False(second.chkCheck.Checked)
        second.Close()
    End Sub

    <Fact>
    Public Sub BrokenSettingsFallBackToDefaults()
        ' The XML is malformed, so reading it fails.
        File.WriteAllText(confFile, "<not a settings file")
        Dim form As New agentx.Form1
        form.Show()
        ' The defaults are joined with a backslash whatever the platform.
        Assert.Equal(Application.StartupPath & "\browsex.db", form.txtDBFile.Text)
        Assert.Equal(Application.StartupPath & "\cache\", form.txtIconCacheDir.Text)
        form.Close()
        File.Delete(confFile)
    End Sub
End Class
