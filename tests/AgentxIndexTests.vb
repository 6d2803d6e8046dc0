
''' <summary>agentx's Form1 with its drop handler reachable, as a drop on the window raises it.</summary>
Public Class DropTarget
    Inherits agentx.Form1

    ''' <summary>
    ''' Wraps the paths in a file-drop DataObject and calls the protected OnDragDrop directly, so
    ''' the form's drop handler runs at once on this thread with key state 0, point (0, 0), and Copy
    ''' as both the allowed and the chosen effect.
    ''' </summary>
    Public Sub Drop(ParamArray paths As String())
        OnDragDrop(New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub
End Class

''' <summary>
''' xUnit builds a new instance for each test. Each one gets a fresh temporary folder holding the
''' catalogue, a watched tree (a.txt and sub/b.png) and an icon cache path. It also gets a shown
''' form with a new, empty catalogue.
''' </summary>
Public Class AgentxIndexTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run in declaration order, so dir must stay above the three paths built
    ''' from it.
    ''' </summary>
    Private ReadOnly dir As String = NewTempDir()
    Private ReadOnly db As String = Path.Combine(dir, "browsex.db")
    Private ReadOnly watch As String = Path.Combine(dir, "watch")
    Private ReadOnly cache As String = Path.Combine(dir, "icons")
    Private ReadOnly form As New DropTarget

    Public Sub New()
        ' Creating watch/sub creates watch as well, so both sample files have a place to go.
        Directory.CreateDirectory(Path.Combine(watch, "sub"))
        ' "hello" is 5 bytes, the Length the first test expects for a.txt.
        File.WriteAllText(Path.Combine(watch, "a.txt"), "hello")
        ' 300×150 is a 2:1 ratio, so the thumbnail test can check that the image comes out as
        ' 256×128.
        Using bm As New Drawing.Bitmap(300, 150)
            bm.Save(Path.Combine(watch, "sub", "b.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        ' The form is shown first, so the paths set below replace whatever it loads on start.
        form.Show()
        form.txtDBFile.Text = db
        form.txtWatchDir.Text = watch
        form.txtIconCacheDir.Text = cache
        ' The folder is new, so no file exists at the catalogue path and the command creates it
        ' without asking.
        form.mnuFileNewDb.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Watching is turned off before the tree is deleted, so the recursive delete below feeds
        ' no events to the watcher.
        form.chkCheck.Checked = False
        form.Close()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Lowercase hex with the dashes removed: bytes AB 01 become "AB-01" and then "ab01". Tests
    ''' match this form against the MD5 column and use it to name cached icons.
    ''' </summary>
    Private Function Md5Of(f As String) As String
        Using m = Security.Cryptography.MD5.Create(), s = File.OpenRead(f)
            Return BitConverter.ToString(m.ComputeHash(s)).Replace("-", "").ToLower
        End Using
    End Function

    ''' <summary>
    ''' The first three hex characters become nested folders: a hash "abc123…" maps to
    ''' icons/a/b/c/abc123….png.
    ''' </summary>
    Private Function CacheFile(md5 As String) As String
        Return Path.Combine(cache, md5(0), md5(1), md5(2), md5 & ".png")
    End Function

    ''' <summary>
    ''' The condition is spliced into the query as raw SQL; the default "1 = 1" counts every row.
    ''' </summary>
    Private Function Rows(Optional where As String = "1 = 1") As Long
        Return CLng(Query(db, "SELECT COUNT(*) FROM File WHERE " & where))
    End Function

    ''' <summary>
    ''' Polls for up to 10 seconds, pumping the message loop every 20 ms so that work posted to the
    ''' UI thread, such as watcher events, can run meanwhile.
    ''' </summary>
    Private Sub WaitFor(condition As Func(Of Boolean))
        Dim until = DateTime.Now.AddSeconds(10)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The condition is checked once more, so a timeout fails the test here and a condition met
        ' on the last poll still passes.
        Assert.True(condition())
    End Sub

    ''' <summary>Runs the action once, while agentx logs the first line that starts with the prefix.</summary>
    Private Sub AtFirstLog(prefix As String, action As Action)
        ' done makes the action run once; the handler stays attached but returns at once
        ' afterwards. The hook relies on agentx selecting each new log line, and it runs the
        ' action inside agentx's own work.
        Dim done = False
        AddHandler form.ListBox1.SelectedIndexChanged, Sub()
                                                           If done OrElse Not CStr(form.ListBox1.SelectedItem).StartsWith(prefix) Then Return
                                                           done = True
                                                           action()
                                                       End Sub
    End Sub

    <Fact>
    Public Sub AddFilesInsertsEachFileOnceWithItsIcon()
        ' Add is clicked twice; the second scan must not duplicate rows.
        Dim a = Path.Combine(watch, "a.txt")
        Dim b = Path.Combine(watch, "sub", "b.png")
        form.btnAdd.PerformClick()
        form.btnAdd.PerformClick()

        ' Two files give two rows, not four.
        Assert.Equal(2L, Rows())
        Assert.Equal(1L, Rows("FullName = '" & a & "' AND MD5 = '" & Md5Of(a) & "' AND Length = 5 AND Type = '.txt'"))
        Assert.Equal(1L, Rows("FullName = '" & b & "' AND MD5 = '" & Md5Of(b) & "' AND Type = '.png'"))
        ' Each row gets its own ObjectID.
        Assert.Equal(2L, Query(db, "SELECT COUNT(DISTINCT ObjectID) FROM File"))
        ' An icon is cached under each file's MD5, the text file included.
        Assert.True(File.Exists(CacheFile(Md5Of(a))))
        Assert.True(File.Exists(CacheFile(Md5Of(b))))
        ' Once the scan is over, the button shows this caption again.
        Assert.Equal("ファイル追加", form.btnAdd.Text)
    End Sub

    <Fact>
    Public Sub SecondClickStopsTheWholeScan()
        ' The tree becomes b.png plus 60 text files in three folders, enough that the scan is
        ' still running at the second click.
        File.Delete(Path.Combine(watch, "a.txt"))
        For Each d In {"s1", "s2", "s3"}
            Directory.CreateDirectory(Path.Combine(watch, d))
            For i = 1 To 20
                File.WriteAllText(Path.Combine(watch, d, i & ".txt"), d & i)
            Next
        Next
        ' A second click while the first file is being added, as a user would stop the scan.
        AtFirstLog("処理中のファイル", Sub() form.btnAdd.PerformClick())
        ' The nested click happens during this one, while the first file is in progress.
        form.btnAdd.PerformClick()

        ' Only the file in progress gets a row; no other file in any folder is added.
        Assert.Equal(1L, Rows())
        Assert.Equal("ファイル追加", form.btnAdd.Text)
    End Sub

    <Fact>
    Public Sub WatchFollowsCreateChangeRenameDelete()
        ' Checking the box starts watching txtWatchDir.
        form.chkCheck.Checked = True
        Dim f = Path.Combine(watch, "new.txt")
        File.WriteAllText(f, "one")
        ' "one" is 3 bytes.
        WaitFor(Function() Rows("FullName = '" & f & "' AND Length = 3") = 1)

        File.AppendAllText(f, "two")
        ' "onetwo" is 6 bytes; the same row is updated with the new hash.
        WaitFor(Function() Rows("FullName = '" & f & "' AND Length = 6 AND MD5 = '" & Md5Of(f) & "'") = 1)

        Dim g = Path.Combine(watch, "renamed.txt")
        File.Move(f, g)
        ' A rename moves the row's FullName; nothing is left under the old name.
        WaitFor(Function() Rows("FullName = '" & g & "'") = 1 AndAlso Rows("FullName = '" & f & "'") = 0)

        File.Delete(g)
        ' The delete removes the only row, since this test never scanned.
        WaitFor(Function() Rows() = 0)
    End Sub

    <Fact>
    Public Sub ScanAndThumbnailsGoOnWhileWatchedFilesComeIn()
        Dim f = Path.Combine(watch, "new.txt")
        ' At the first file, the user turns watching on and a new file comes in.
        AtFirstLog("処理中のファイル", Sub()
                                   form.chkCheck.Checked = True
                                   File.WriteAllText(f, "new")
                                   ' WaitFor pumps messages inside the log handler, so the
                                   ' watcher's insert runs while the scan is paused at its first
                                   ' file.
                                   WaitFor(Function() Rows("FullName = '" & f & "'") = 1)
                               End Sub)
        form.btnAdd.PerformClick()

        ' a.txt and b.png from the scan plus new.txt from the watcher: the file that appeared
        ' mid-scan has exactly one row.
        Assert.Equal(3L, Rows())
        Assert.Equal("ファイル追加", form.btnAdd.Text)

        ' Another one comes in while the thumbnails are made.
        Dim g = Path.Combine(watch, "newer.txt")
        ' The thumbnail pass is hooked at its first progress line, the one starting " 1/".
        AtFirstLog(" 1/", Sub()
                              File.WriteAllText(g, "newer")
                              WaitFor(Function() Rows("FullName = '" & g & "'") = 1)
                          End Sub)
        form.btnMakeThumb.PerformClick()
        ' The watcher's insert landed during the thumbnail pass, and the pass still completed.
        Assert.Equal(4L, Rows())
    End Sub

    <Fact>
    Public Sub ScanLogsAFileItCannotReadAndGoesOn()
        Dim a = Path.Combine(watch, "a.txt")
        ' FileShare.None locks a.txt against reading for as long as the scan runs inside this
        ' block.
        Using writer As New FileStream(a, FileMode.Open, FileAccess.Write, FileShare.None)
            form.btnAdd.PerformClick()
        End Using

        ' Only b.png gets a row.
        Assert.Equal(1L, Rows())
        Assert.Equal(1L, Rows("FullName = '" & Path.Combine(watch, "sub", "b.png") & "'"))
        ' A log line that ends with the path, and is not the in-progress line, records the
        ' failure.
        Assert.Contains(form.ListBox1.Items.Cast(Of String), Function(l) l.EndsWith(" " & a) AndAlso Not l.StartsWith("処理中"))
        Assert.Equal("ファイル追加", form.btnAdd.Text)
    End Sub

    ''' <summary>Raises a watcher event and runs its handler at once, so that a failure shows here.</summary>
    Private Sub Raise(change As WatcherChangeTypes, name As String)
        ' With SynchronizingObject cleared, the protected On<Change> method runs the handlers on
        ' this thread. An exception then comes back through Invoke, wrapped in
        ' TargetInvocationException, and fails the test.
        form.FileSystemWatcher1.SynchronizingObject = Nothing
        ' The method name is built from the enum name, e.g. Created gives OnCreated.
        Dim raiser = GetType(FileSystemWatcher).GetMethod("On" & change.ToString, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        raiser.Invoke(form.FileSystemWatcher1, {New FileSystemEventArgs(change, watch, name)})
    End Sub

    <Fact>
    Public Sub WatchLeavesWhatItCannotIndex()
        Directory.CreateDirectory(Path.Combine(watch, "folder"))
        ' A folder is not a file to index, whether created or changed.
        Raise(WatcherChangeTypes.Created, "folder")
        Raise(WatcherChangeTypes.Changed, "folder")
        ' a.txt was there before watching began, so it has no row.
        Raise(WatcherChangeTypes.Changed, "a.txt")
        ' CreateNew with FileShare.None: the file exists but cannot be opened when its event
        ' arrives.
        Using writer As New FileStream(Path.Combine(watch, "busy.txt"), FileMode.CreateNew, FileAccess.Write, FileShare.None)
            Raise(WatcherChangeTypes.Created, "busy.txt")
        End Using
        ' None of the four events added a row, and none threw.
        Assert.Equal(0L, Rows())

        ' A known file changed while its writer still holds it.
        form.btnAdd.PerformClick()
        ' The appended byte is flushed, so the file on disk grows to 6 bytes while the lock keeps
        ' the handler from reading it. The row must keep the 5 bytes the scan recorded.
        Using writer As New FileStream(Path.Combine(watch, "a.txt"), FileMode.Append, FileAccess.Write, FileShare.None)
            writer.WriteByte(33)
            writer.Flush()
            Raise(WatcherChangeTypes.Changed, "a.txt")
        End Using
        Assert.Equal(1L, Rows("Length = 5 AND FullName = '" & Path.Combine(watch, "a.txt") & "'"))
    End Sub

    <Fact>
    Public Sub ThumbnailsAreMadeForEveryRow()
        form.btnAdd.PerformClick()
        ' The icons made by the scan are removed, so the check below sees only what the thumbnail
        ' pass writes.
        Directory.Delete(cache, True)

        form.btnMakeThumb.PerformClick()

        Using thumb = Drawing.Image.FromFile(CacheFile(Md5Of(Path.Combine(watch, "sub", "b.png"))))
            ' Scaled to fit 256 wide with the ratio kept: 150 × 256 / 300 = 128.
            Assert.Equal(256, thumb.Width)
            Assert.Equal(128, thumb.Height)
        End Using
        ' The text file gets a cached icon too.
        Assert.True(File.Exists(CacheFile(Md5Of(Path.Combine(watch, "a.txt")))))
    End Sub

    <Fact>
    Public Sub ConsistencyCheckFollowsAMovedFile()
        form.btnAdd.PerformClick()
        Dim moved = Path.Combine(watch, "sub", "a.txt")
        ' a.txt keeps its contents, only its folder changes.
        File.Move(Path.Combine(watch, "a.txt"), moved)

        form.btnCheck.PerformClick()

        ' The check updates the row to the new path rather than adding another, so the count stays
        ' 2.
        Assert.Equal(1L, Rows("FullName = '" & moved & "'"))
        Assert.Equal(2L, Rows())
    End Sub

    <Fact>
    Public Sub DroppedFilesAndFoldersAreInserted()
        ' One file and one folder are dropped; the folder is walked into.
        form.Drop(Path.Combine(watch, "a.txt"), Path.Combine(watch, "sub"))

        ' a.txt and, from the folder, b.png.
        Assert.Equal(2L, Rows())
        Assert.Equal(1L, Rows("FullName = '" & Path.Combine(watch, "sub", "b.png") & "'"))
    End Sub
End Class
