' Indexes the files under a chosen folder into a SQLite File table, and caches a PNG icon or
' thumbnail for each file under a path built from its MD5. Rows are keyed by the file's NTFS
' object ID, so a moved or renamed file keeps its row. Each row records the MD5, length, last
' write time and full path. A manual run goes btnAdd_Click, Func_AddFile, DiskUsage, then
' SearchDir, InsertFile, GetObjectID, MD5FromFile2 and IconCache, while Timer1 reports progress
' from the shared du_*, fin_* and processing_stage fields. FileSystemWatcher handlers keep rows
' current between runs, and every query goes through the Ex* helpers on the single con field,
' which callers must open before and close after. Application.DoEvents inside the long loops keeps
' the window live, which is also how stop clicks and watcher events get to run mid-scan.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Xml

Public Class Form1
  ''' <summary>
  ''' The only connection the Ex* helpers use; whoever starts a job assigns a freshly opened
  ''' connection here and closes it when the job ends.
  ''' </summary>
  Dim con As SQLiteConnection
  Dim confFile As String = Application.StartupPath & "\conf_agentx.xml"

  ''' <summary>
  ''' PathFromString loops from 0 to this value inclusive, so 2 yields three one-character folder
  ''' levels, e.g. an MD5 beginning "9f3" gives "9\f\3\".
  ''' </summary>
  Private _cache_dir_level = 2
  ''' <summary>
  ''' du_count and du_length are the totals from the DiskUsage pass; fin_count and fin_length grow
  ''' per file in InsertFile, and together they give Timer1 its progress and remaining-time figures.
  ''' </summary>
  Private du_count As Double
  Private du_length As Double
  Private fin_count As Double
  Private fin_length As Double
  ''' <summary>
  ''' Fraction from 0 to 1 of the current file hashed so far, set by MD5FromFile2; it covers one
  ''' file, not the whole run.
  ''' </summary>
  Private fin_percent As Double

  Private processing_filename As String
  Private start_time As DateTime
  Private end_time As DateTime
  Private IsWatchingDir As Boolean
  ''' <summary>
  ''' 0 while DiskUsage counts and 1 while files are indexed or hashed; Timer1_Tick picks its
  ''' message from this value.
  ''' </summary>
  Private processing_stage As Integer

  ''' <summary>
  ''' These three values feed CTL_CODE to build the object ID control codes.
  ''' </summary>
  Private Const FILE_DEVICE_FILE_SYSTEM As Integer = &H9
  Private Const METHOD_BUFFERED As Integer = 0
  Private Const FILE_ANY_ACCESS As Integer = 0

  ''' <summary>
  ''' Unit scale for Func_Unit; Auto picks the largest binary unit that the value exceeds.
  ''' </summary>
  Enum UnitMode
    Auto
    Byte_
    Kilo
    Mega
    Giga
    Tera
  End Enum

  ''' <summary>
  ''' Asks the shell for a file's icon; with the icon flag the handle comes back in psfi.hIcon and
  ''' the caller must destroy it.
  ''' </summary>
  Private Declare Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHGetFileInfo.SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
  ''' <summary>
  ''' Holds the settings between ReadConf and SaveConf; LoadConf replaces it with the object
  ''' ReadConf builds.
  ''' </summary>
  Dim conf As New clsConf

  ''' <summary>
  ''' Setting chkCheck.Checked from the saved flag raises CheckedChanged, so a saved watching state
  ''' starts the watcher during load.
  ''' </summary>
  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    LoadConf()
  End Sub

  Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    SaveConf()
  End Sub

#Region "ユーザインターフェースのためのサブルーチン"
  ''' <summary>
  ''' Minimizing hides the taskbar button, leaving the tray menu's cmsRestore as the way back;
  ''' restoring raises Resize again and shows the button.
  ''' </summary>
  Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    If Me.WindowState = FormWindowState.Minimized Then
      Me.ShowInTaskbar = False
    Else
      Me.ShowInTaskbar = True
    End If
  End Sub

#End Region

#Region "追加機能"
  ''' <summary>
  ''' Recursively adds every file's count and size to du_count and du_length, keeping Timer1 on so
  ''' the stage 0 message updates. A folder that throws, such as an access denial, stops counting
  ''' there and leaves its message in processing_filename, but the caller's loop goes on with its
  ''' next subfolder.
  ''' </summary>
  Private Sub DiskUsage(ByVal dir As String)
    Timer1.Enabled = True

    Try
      For Each f As String In Directory.GetFiles(dir)
        Dim fi As New FileInfo(f)
        du_count += 1
        du_length += fi.Length
        processing_filename = f
        ' Lets Timer1 ticks and repaints through during a long count.
        Application.DoEvents()
      Next

      For Each d As String In Directory.GetDirectories(dir)
        DiskUsage(d)
      Next
    Catch ex As Exception
      processing_filename = ex.Message
    End Try

    Timer1.Enabled = False
  End Sub

  ''' <summary>
  ''' Walks the tree and passes each file to InsertFile. Stopping works by polling btnAdd's text: a
  ''' click handled during DoEvents sets it to the stopping text, and each level then exits. A
  ''' folder that throws is logged and its remaining entries are skipped, while the parent folder
  ''' continues.
  ''' </summary>
  Public Sub SearchDir(ByVal dir As String)
    Try
      For Each f As String In Directory.GetFiles(dir)
        If btnAdd.Text = "停止中..." Then
          Exit Sub
        End If

        InsertFile(f)

        Application.DoEvents()
      Next

      For Each d As String In Directory.GetDirectories(dir)
        If btnAdd.Text = "停止中..." Then Exit Sub
        SearchDir(d)
      Next
    Catch ex As Exception
      Logging(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Adds one file to the File table or refreshes its path. The object ID is read first, so a file
  ''' whose ID cannot be obtained throws before the counters move and is neither counted nor stored.
  ''' A new object ID is hashed, inserted and given an icon. A known ID only has FullName rewritten
  ''' when it differs, so a moved file keeps its row and is not hashed again, and changed content is
  ''' left to the watcher's Changed handler.
  ''' </summary>
  Private Sub InsertFile(ByVal f As String)
    Try
      Dim objID As String = GetObjectID(f)
      Dim fi As New FileInfo(f)
      Dim md5 As String
      fin_count += 1
      fin_length += fi.Length
      processing_filename = f

      Logging("処理中のファイル " & processing_filename)

      ' ExScalar returns the COUNT as a boxed integer, compared against 0 here; objID is hex
      ' digits only, so unlike the paths it needs no quote doubling.
      If ExScalar("SELECT COUNT(FileID) FROM File WHERE ObjectId = '" & objID & "'") = 0 Then
        md5 = MD5FromFile2(f)
        ExNonQuery("INSERT INTO File ( " & _
                   "  ObjectID, " & _
                   "   MD5, " & _
                   "   Length, " & _
                   "   LastWriteTime, " & _
                   "   FullName, " & _
                   "   Type, " & _
                   "   Descri ) VALUES ( " & _
                   "  '" & objID & "', " & _
                   "   '" & md5 & "', " & _
                   "   '" & fi.Length & "', " & _
                   "   '" & fi.LastWriteTime & "', " & _
                   "   '" & f.Replace("'", "''") & "', " & _
                   "   '" & Path.GetExtension(f).Replace("'", "''") & "', " & _
                   "   '')")
        ' Only newly inserted rows get an icon here; Func_MakeThumb fills the cache for rows
        ' already stored.
        IconCache(f, md5)
      Else
        ExNonQuery("UPDATE File SET " & _
                   "FullName = '" & f.Replace("'", "''") & "' " & _
                   "WHERE ObjectId = '" & objID & "' and " & _
                   "FullName != '" & f.Replace("'", "''") & "'")
      End If
    Catch ex As Exception
      Logging(ex.Message & " " & f)
    End Try
  End Sub

  ''' <summary>
  ''' Writes the cache PNG at the cache folder plus PathFromString(md5) plus the MD5 and ".png",
  ''' e.g. an MD5 "9f3c…" becomes "&lt;cache&gt;\9\f\3\9f3c….png". Files with the same content share
  ''' one PNG, and an existing PNG is never rewritten.
  ''' </summary>
  Private Sub IconCache(ByVal f As String, ByVal md5 As String)
    Dim cache_dir = Path.Combine(txtIconCacheDir.Text, PathFromString(md5, _cache_dir_level))
    Dim cache_file = cache_dir & md5 & ".png"

    If File.Exists(cache_file) Then
      ' キャッシュが存在する場合は処理をしない
      Return
    End If

    If Not Directory.Exists(cache_dir) Then
      Directory.CreateDirectory(cache_dir)
    End If

    ' The test is case-sensitive and only two of the checks include the dot, so ".JPG" takes the
    ' icon route while any name ending in "gif" or "bmp" is loaded as an image.
    If f.EndsWith(".jpg") Or f.EndsWith(".png") Or f.EndsWith("gif") Or f.EndsWith("bmp") Then
      CreateThumnail(f, md5)
    Else
      Dim ret As IntPtr
      Dim shinfo As New SHGetFileInfo.SHFILEINFO
      ' A zero return means the shell supplied no icon, and then no PNG is written.
      ret = SHGetFileInfo(f, 0, shinfo, Marshal.SizeOf(shinfo), SHGFI_ICON)

      ' A non-zero return means shinfo was filled in.
      If Not ret.Equals(IntPtr.Zero) Then
        ' ToBitmap copies the icon's pixels into a managed bitmap, which is why the shell handle
        ' can be destroyed right after saving.
        Dim bm As Bitmap = Icon.FromHandle(shinfo.hIcon).ToBitmap

        Using fs As New FileStream(cache_file, FileMode.Create)
          bm.Save(fs, Imaging.ImageFormat.Png)
        End Using
        bm.Dispose()
        DestroyIcon(shinfo.hIcon)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Scales the image so its longer side becomes 256 pixels, keeping the aspect ratio, and writes
  ''' it as PNG into the MD5 cache path. For example, 1024x768 gives p = 0.25 and a 256x192 output,
  ''' and 100x50 is enlarged to 256x128. A square image takes the Else branch and comes out at
  ''' 256x256. The Double-to-Integer assignments round the scaled side.
  ''' </summary>
  Private Sub CreateThumnail(ByVal f As String, ByVal md5 As String)
    Dim bm As Bitmap
    Dim g As Graphics
    Dim src As Bitmap
    Dim p As Double
    Dim x As Integer
    Dim y As Integer
    src = New Bitmap(f)
    Dim dir = Path.Combine(txtIconCacheDir.Text, PathFromString(md5, _cache_dir_level))

    If src.Width > src.Height Then
      p = 256 / src.Width
      x = 256
      y = src.Height * p
    Else
      p = 256 / src.Height
      x = src.Width * p
      y = 256
    End If

    bm = New Bitmap(x, y)
    g = Graphics.FromImage(bm)
    g.InterpolationMode = Drawing2D.InterpolationMode.Default
    g.DrawImage(src, 0, 0, x, y)

    Using fs As New FileStream(dir & md5 & ".png", FileMode.Create)
      bm.Save(fs, Imaging.ImageFormat.Png)
    End Using
    g.Dispose()
    bm.Dispose()
    src.Dispose()
  End Sub

  ''' <summary>
  ''' Returns the first num+1 characters of str, each followed by a backslash, e.g. ("abcd", 2)
  ''' gives "a\b\c\". str must be at least num+1 characters long or Substring throws.
  ''' </summary>
  Private Function PathFromString(ByVal str As String, ByVal num As Integer)
    Dim sb As New StringBuilder

    For i As Integer = 0 To num
      sb.Append(str.Substring(i, 1) & "\")
    Next

    Return sb.ToString
  End Function

  Private Sub btnDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWatchDir.Click
    If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      txtWatchDir.Text = FolderBrowserDialog1.SelectedPath
    End If
  End Sub

  ''' <summary>
  ''' CheckFileExists is off so a path for a database not yet created can be chosen for Func_DbNew.
  ''' </summary>
  Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBFile.Click
    OpenFileDialog1.Filter = "SQLite ファイル (*.db)|*.db|SQLite ファイル (*.sqlite)|*.sqlite|すべてのファイル (*.*)|*.*"
    OpenFileDialog1.CheckFileExists = False
    OpenFileDialog1.FileName = "browsex.db"

    If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      txtDBFile.Text = OpenFileDialog1.FileName
    End If
  End Sub

  Private Sub btnIconCacheDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIconCacheDir.Click
    If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      txtIconCacheDir.Text = FolderBrowserDialog1.SelectedPath
    End If
  End Sub
#End Region

#Region "メニュー"
#Region "ファイル(&P)"
  Private Sub mnuFileNewDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewDb.Click
    Func_DbNew()
  End Sub

  ''' <summary>
  ''' End stops the process at once, so FormClosed and its SaveConf do not run on this path; the
  ''' tray menu's exit does the same.
  ''' </summary>
  Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
    End
  End Sub
#End Region

#Region "ファイル操作"
  ''' <summary>
  ''' Runs one full indexing pass on the watch folder inside btnAdd's click handler. It opens con,
  ''' zeroes every progress field and drops the process to Idle priority. It then counts the tree
  ''' first so stage 1 has totals for its percent and remaining time, and then indexes. The button
  ''' text is reset after SearchDir returns, whether the walk finished or was stopped, which also
  ''' clears the stop flag for the next run.
  ''' </summary>
  Private Sub Func_AddFile()
    con = ExOpen("Data Source=" & txtDBFile.Text)

    du_count = 0
    du_length = 0
    fin_count = 0
    fin_length = 0
    fin_percent = 0
    processing_stage = 0
    System.Diagnostics.Process.GetCurrentProcess.PriorityClass = System.Diagnostics.ProcessPriorityClass.Idle

    DiskUsage(txtWatchDir.Text)

    processing_stage = 1
    start_time = DateTime.Now

    Logging("開始時刻 " & System.DateTime.Now.ToLocalTime)

    SearchDir(txtWatchDir.Text)
    btnAdd.Text = "ファイル追加"

    Logging("停止時刻 " & System.DateTime.Now.ToLocalTime)

    con.Close()
  End Sub

  ''' <summary>
  ''' At stage 1 the rate is the bytes indexed divided by elapsed seconds, and the remaining time is
  ''' the bytes left divided by that rate. For example, 100 MB done in 50 s gives 2 MB/s, and with
  ''' 300 MB in total the remainder is 200 MB, about 100 s. Passing True to Logging rewrites the
  ''' last list line instead of adding one.
  ''' </summary>
  Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    Select Case processing_stage
      Case 0
        Logging(String.Format("ファイル数とサイズを取得中... {0:#,0} ファイル {1:#}", du_count, Func_Unit(du_length, UnitMode.Auto)), True)
      Case 1
        Dim ts As System.TimeSpan = DateTime.Now - start_time
        Dim rm As Double = fin_length / ts.TotalSeconds
        Logging(String.Format("ファイル数 {0:#,0}/{1:#,0} 処理サイズ {2:#}/{3:#} 残り時間 {4:#,0} 秒 処理速度 {5:#,0}/s {6:###} %", fin_count, du_count, Func_Unit(fin_length, UnitMode.Auto), Func_Unit(du_length, UnitMode.Auto), Math.Floor((du_length - fin_length) / rm), Func_Unit(rm, UnitMode.Auto), fin_percent * 100), True)
    End Select
  End Sub

#End Region

#Region "ファイル監視"
#Region "ファイル監視(それぞれのイベント)"
  ''' <summary>
  ''' SynchronizingObject is the form, so watcher events run on the UI thread one after another.
  ''' Because they share con, they must not run in parallel. An event that comes through DoEvents
  ''' during a scan or a thumbnail run uses the connection the run has open and leaves it open.
  ''' </summary>
  Private Sub FileSystemWatcher1_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
    Dim fi As New FileInfo(e.FullPath)
    Dim odb_v As SQLiteDataReader
    ' A run or thumbnail job that holds con open is reused and left open; otherwise the handler
    ' opens its own connection and closes it at the end.
    Dim ownCon As Boolean = Not ExIsOpen()

    If ownCon Then con = ExOpen("Data Source=" & txtDBFile.Text)
    odb_v = ExReaderRead("SELECT * FROM File WHERE FullName = '" & e.FullPath.Replace("'", "''") & "'")
    ' ExReaderRead has already called Read, so this compares against the first row with this path.
    ' A path with no row (a folder, or a file added before watching began) is left alone.
    Try
      If Not odb_v.HasRows Then
      ElseIf fi.Length <> odb_v("Length") Then
        ' A length change means new content, so the whole file is hashed again; an equal length
        ' only refreshes the write time, without reading the file.
        ExNonQuery("UPDATE File SET " & _
                   "   Length = '" & fi.Length & "', " & _
                   "   MD5 = '" & MD5FromFile2(e.FullPath) & "', " & _
                   "   LastWriteTime = '" & fi.LastWriteTime & "' " & _
                   "WHERE FullName = '" & e.FullPath.Replace("'", "''") & "'")
        Logging("Changed: Length, MD5, LastWriteTime " & e.FullPath)
      Else
        ExNonQuery("UPDATE File SET " & _
                   "   LastWriteTime = '" & fi.LastWriteTime & "' " & _
                   "WHERE FullName = '" & e.FullPath.Replace("'", "''") & "'")
        Logging("Changed: LastWriteTime " & e.FullPath)
      End If
    Catch ex As Exception
      ' A file its writer still holds cannot be read: the row stays as it was.
      Logging(ex.Message & " " & e.FullPath)
    End Try
    ' The reader is closed before the connection, which the handler may close next.
    odb_v.Close()
    If ownCon Then con.Close()
  End Sub

  ''' <summary>
  ''' Moves the row by exact old path, so only a row whose FullName equals OldFullPath changes; the
  ''' True argument echoes the SQL into the log.
  ''' </summary>
  Private Sub FileSystemWatcher1_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FileSystemWatcher1.Renamed
    Dim ownCon As Boolean = Not ExIsOpen()
    If ownCon Then con = ExOpen("Data Source=" & txtDBFile.Text)
    ExNonQuery("UPDATE File SET " & _
               "   FullName = '" & e.FullPath.Replace("'", "''") & "' " & _
               "WHERE FullName = '" & e.OldFullPath.Replace("'", "''") & "'", True)
    Logging("Renamed: " & e.OldFullPath & "->" & e.FullPath)
    If ownCon Then con.Close()
  End Sub

  ''' <summary>
  ''' Removes rows whose FullName equals the deleted path exactly.
  ''' </summary>
  Private Sub FileSystemWatcher1_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Deleted
    Dim ownCon As Boolean = Not ExIsOpen()
    If ownCon Then con = ExOpen("Data Source=" & txtDBFile.Text)
    ExNonQuery("DELETE FROM File WHERE FullName = '" & e.FullPath.Replace("'", "''") & "'", True)
    Logging("Deleted: " & e.FullPath)
    If ownCon Then con.Close()
  End Sub

  ''' <summary>
  ''' Uses MD5FromFile, which returns Nothing instead of throwing and drives no progress display. A
  ''' known object ID, e.g. a file moved in from elsewhere on the same volume, has its row rewritten
  ''' in full; otherwise a row is inserted. No icon is cached here.
  ''' </summary>
  Private Sub FileSystemWatcher1_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Created
    Dim fi As FileInfo = New FileInfo(e.FullPath)
    Dim md5 As String = MD5FromFile(e.FullPath)
    ' A folder, or a file its writer still holds, cannot be read: it is left for a later scan.
    If md5 Is Nothing Then Exit Sub
    Dim objID As String = GetObjectID(e.FullPath)
    Dim ownCon As Boolean = Not ExIsOpen()

    If ownCon Then con = ExOpen("Data Source=" & txtDBFile.Text)
    If ExScalar("SELECT COUNT(FileID) FROM File WHERE ObjectID = '" & objID & "'") > 0 Then
      ExNonQuery("UPDATE File SET " & _
                 "   Length = '" & fi.Length & "', " & _
                 "   MD5 = '" & md5 & "', " & _
                 "   LastWriteTime = '" & fi.LastWriteTime & "', " & _
                 "   FullName = '" & e.FullPath.Replace("'", "''") & "' " & _
                 "WHERE ObjectID = '" & objID & "'")
    Else
      ExNonQuery("INSERT INTO File ( " & _
                 "   Length, " & _
                 "   ObjectID, " & _
                 "   MD5, " & _
                 "   LastWriteTime, " & _
                 "   FullName, " & _
                 "  Type, " & _
                 "  Descri ) VALUES ( " & _
                 "  '" & fi.Length & "', " & _
                 "  '" & objID & "', " & _
                 "  '" & md5 & "', " & _
                 "  '" & fi.LastWriteTime & "', " & _
                 "  '" & e.FullPath.Replace("'", "''") & "', " & _
                 "  '" & Path.GetExtension(e.FullPath).Replace("'", "''") & "', " & _
                 "  '' )")
    End If
    If ownCon Then con.Close()
  End Sub
#End Region

  Private Sub chkCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheck.CheckedChanged
    If chkCheck.Checked Then
      ' This connection is never opened here. A watcher event opens its own connection into con
      ' unless a run holds one open, and a running scan keeps its open one.
      If Not ExIsOpen() Then con = ExConnection("Data Source=" & txtDBFile.Text)
      ' The watcher follows whatever txtWatchDir holds at the moment of checking; a later edit to
      ' the box needs the box unchecked and checked again.
      Me.FileSystemWatcher1.Path = txtWatchDir.Text
      Me.FileSystemWatcher1.EnableRaisingEvents = True
    Else
      Me.FileSystemWatcher1.EnableRaisingEvents = False
    End If
  End Sub
#End Region
#End Region

#Region "コンテキスト メニュー(タスクトレイのアイコン)"
  ''' <summary>
  ''' Setting Normal raises Resize, which shows the taskbar button again.
  ''' </summary>
  Private Sub cmsRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmsRestore.Click
    Me.WindowState = FormWindowState.Normal
  End Sub

  Private Sub cmsExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmsExit.Click
    End
  End Sub
#End Region

#Region "ツール"
#Region "ユーティリティ"
  Private Sub mnuToolsDbOptimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDbOptimize.Click
    Func_DbOptimize()
  End Sub
#End Region

#Region "一般"
#Region "操作"
  ''' <summary>
  ''' The button's text doubles as the run state. The start text launches Func_AddFile, which runs
  ''' inside this handler until the walk ends. A second click, delivered during that run's DoEvents,
  ''' lands in the Else branch and sets the stopping text that SearchDir polls.
  ''' </summary>
  Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
    If btnAdd.Text = "ファイル追加" Then
      btnAdd.Text = "停止"
      Func_AddFile()
    Else
      btnAdd.Text = "停止中..."
    End If
  End Sub

  Private Sub btnThumb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeThumb.Click
    Func_MakeThumb()
  End Sub

  ''' <summary>
  ''' Regenerates cache PNGs for every stored row from its saved path and MD5, with a progress line
  ''' that is rewritten in place. IconCache skips any MD5 whose PNG already exists, so a repeat run
  ''' only fills gaps.
  ''' </summary>
  Private Sub Func_MakeThumb()
    con = ExOpen("Data Source=" & txtDBFile.Text)
    Dim cnt = ExScalar("SELECT COUNT(FileID) FROM File")
    Dim file_id As Integer
    file_id = 0

    Dim r As SQLiteDataReader
    r = ExReader("SELECT * FROM File")
    While r.Read
      file_id += 1

      ' r!FullName is a lookup of the FullName column by name on the current row.
      Logging(file_id & "/" & cnt & " " & r!FullName, True)
      IconCache(r!FullName, r!MD5)
      Application.DoEvents()
    End While

    con.Close()
  End Sub

  Private Sub btnChk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
    con = ExOpen("Data Source=" & txtDBFile.Text)

    FileCheck(txtWatchDir.Text)

    con.Close()
  End Sub

  ''' <summary>
  ''' For each file on disk, any row holding the same object ID under another path has FullName
  ''' rewritten to the current path. An error on one file is logged and the loop moves on, while an
  ''' error listing a folder abandons that folder only.
  ''' </summary>
  Public Sub FileCheck(ByVal dir As String)
    '存在するファイルのオブジェクト ID から、同じオブジェクト ID を持つが、異なるファイル名である場合、通知を表示する。
    Dim idstr As String

    Try
      For Each f As String In Directory.GetFiles(dir)
        Try
          idstr = GetObjectID(f)
          Logging(idstr & " " & f, True)
          If ExScalar("SELECT COUNT(FileID) FROM File WHERE ObjectID = '" & idstr & "' AND FullName != '" & f.Replace("'", "''") & "'") > 0 Then
            ExNonQuery("UPDATE File SET FullName = '" & f.Replace("'", "''") & "' WHERE ObjectID = '" & idstr & "'")
            Logging("修復 " & f)
          End If
        Catch ex As Exception
          Logging(ex.Message & " " & f)
        End Try
        Application.DoEvents()
      Next

      For Each d As String In Directory.GetDirectories(dir)
        FileCheck(d)
      Next
    Catch ex As Exception
      Logging(ex.Message)
    End Try
  End Sub
#End Region
#End Region
#End Region

#Region "ドラッグ アンド ドロップでのファイル追加"
  ''' <summary>
  ''' Only drags carrying file paths are accepted, shown as a copy.
  ''' </summary>
  Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
    If e.Data.GetDataPresent(DataFormats.FileDrop) Then
      e.Effect = System.Windows.Forms.DragDropEffects.Copy
    Else
      e.Effect = System.Windows.Forms.DragDropEffects.None
    End If
  End Sub

  ''' <summary>
  ''' A dropped folder is walked with SearchDir and a dropped file goes straight to InsertFile. The
  ''' counters are not reset and no DiskUsage pass runs, so progress totals carry over from earlier
  ''' runs. The local name path hides System.IO.Path inside this method.
  ''' </summary>
  Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
    con = ExOpen("Data Source=" & txtDBFile.Text)
    Dim path() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
    Dim i As Integer
    For i = 0 To path.Length - 1
      If Directory.Exists(path(i)) Then
        SearchDir(path(i))
      Else
        InsertFile(path(i))
      End If
    Next
    con.Close()
  End Sub
#End Region

#Region "SQLiteラップ"
  ''' <summary>
  ''' Returns an unopened connection; callers open it themselves or leave it closed.
  ''' </summary>
  Private Function ExConnection(ByVal conStr As String) As SQLiteConnection
    Return New SQLiteConnection(conStr)
  End Function

  ''' <summary>
  ''' Each call makes and opens a new connection, which the caller usually stores in con.
  ''' </summary>
  Private Function ExOpen(ByVal conStr As String) As SQLiteConnection
    Dim newCon As SQLiteConnection
    newCon = New SQLiteConnection(conStr)
    newCon.Open()
    Return newCon
  End Function

  ''' <summary>
  ''' True while a scan, thumbnail run or other job holds con open.
  ''' </summary>
  Private Function ExIsOpen() As Boolean
    Return con IsNot Nothing AndAlso con.State = ConnectionState.Open
  End Function

  ''' <summary>
  ''' Returns the affected row count. Func_DbNew and Func_DbOptimize pass several
  ''' semicolon-separated statements in one call; a True logging flag echoes the SQL first.
  ''' </summary>
  Private Function ExNonQuery(ByVal sql As String, Optional ByVal logging As Boolean = False) As Integer
    Dim cmd As SQLiteCommand = con.CreateCommand
    cmd.CommandText = sql
    If logging Then SqlLogging(cmd.CommandText)
    Return cmd.ExecuteNonQuery
  End Function

  ''' <summary>
  ''' The caller steps through the rows with Read.
  ''' </summary>
  Private Function ExReader(ByVal sql As String, Optional ByVal logging As Boolean = False) As SQLiteDataReader
    Dim cmd As SQLiteCommand = con.CreateCommand
    cmd.CommandText = sql
    If logging Then SqlLogging(cmd.CommandText)
    Return cmd.ExecuteReader
  End Function

  ''' <summary>
  ''' The reader is already on its first row when returned; HasRows tells whether that row exists
  ''' before columns are read.
  ''' </summary>
  Private Function ExReaderRead(ByVal sql As String, Optional ByVal logging As Boolean = False) As SQLiteDataReader
    Dim cmd As SQLiteCommand = con.CreateCommand
    cmd.CommandText = sql
    If logging Then SqlLogging(cmd.CommandText)
    Dim r As SQLiteDataReader
    r = cmd.ExecuteReader
    r.Read()
    Return r
  End Function

  ''' <summary>
  ''' Returns the first column of the first row, which for the COUNT queries here is the count.
  ''' </summary>
  Private Function ExScalar(ByVal sql As String, Optional ByVal logging As Boolean = False) As Object
    Dim cmd As SQLiteCommand = con.CreateCommand
    cmd.CommandText = sql
    If logging Then SqlLogging(cmd.CommandText)
    Return cmd.ExecuteScalar
  End Function

#End Region

#Region "ログ"
  ''' <summary>
  ''' With cr set, a last line beginning with a space is treated as a progress line and overwritten,
  ''' e.g. " 3/10 a.txt" becomes " 4/10 b.txt". Otherwise a new line is added first and then
  ''' overwritten. That path reads the last item, so the list must hold at least one line. Plain
  ''' lines are appended, and the oldest is dropped past 1000. The last line is always selected so
  ''' the view follows it.
  ''' </summary>
  Private Sub Logging(ByVal t As String, Optional ByVal cr As Boolean = False)
    ListBox1.BeginUpdate()
    If cr Then
      If Not CType(ListBox1.Items.Item(ListBox1.Items.Count - 1), String).StartsWith(" ") Then
        ListBox1.Items.Add("")
      End If

      ListBox1.Items.Item(ListBox1.Items.Count - 1) = " " & t
    Else
      ListBox1.Items.Add(t)
      ' ぐわーんってなっちゃう
      If ListBox1.Items.Count > 1000 Then
        ListBox1.Items.RemoveAt(0)
      End If
    End If
    ListBox1.SelectedIndex = ListBox1.Items.Count - 1
    ListBox1.EndUpdate()
  End Sub

  ''' <summary>
  ''' Collapses each run of whitespace to one space, then adds each non-blank piece split on
  ''' semicolons as its own line, e.g. "VACUUM; REINDEX;" becomes "VACUUM" and " REINDEX".
  ''' </summary>
  Private Sub SqlLogging(ByVal text As String)
    ListBox1.BeginUpdate()
    Dim r As New Regex("(\s+)")
    text = r.Replace(text, " ")

    For Each c As String In text.Split(";")
      If Not c.Trim = "" Then
        ListBox1.Items.Add(c)
        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
        If ListBox1.Items.Count > 1000 Then
          ListBox1.Items.RemoveAt(0)
        End If
      End If
    Next

    ListBox1.EndUpdate()
  End Sub
#End Region

#Region "その他関数"
  ''' <summary>
  ''' Uses powers of 1024. Auto compares with strict greater-than, so exactly 1024 shows as "1,024
  ''' B", 1536 rounds up to "2 KB", and 5,242,880 shows as "5 MB". The "#" placeholders drop a lone
  ''' zero, so 0 prints as " B".
  ''' </summary>
  Private Function Func_Unit(ByVal value As Double, ByVal mode As UnitMode) As String
    Select Case mode
      Case UnitMode.Tera
        Return (value / 1099511627776).ToString("#,#.## TB")
      Case UnitMode.Giga
        Return (value / 1073741824).ToString("#,#.## GB")
      Case UnitMode.Mega
        Return (value / 1048576).ToString("#,#.## MB")
      Case UnitMode.Kilo
        Return Math.Ceiling(value / 1024).ToString("#,# KB")
      Case UnitMode.Byte_
        Return value.ToString("#,# B")
      Case Else
        ' Auto repeats the fixed-unit branches, picking the first threshold the value exceeds.
        If value > 1099511627776 Then
          Return (value / 1099511627776).ToString("#,#.## TB")
        ElseIf value > 1073741824 Then
          Return (value / 1073741824).ToString("#,#.## GB")
        ElseIf value > 1048576 Then
          Return (value / 1048576).ToString("#,#.## MB")
        ElseIf value > 1024 Then
          Return Math.Ceiling(value / 1024).ToString("#,# KB")
        Else
          Return value.ToString("#,# B")
        End If
    End Select
  End Function

  ''' <summary>
  ''' Hashes the whole file into 32 lowercase hex digits, in the same form as MD5FromFile2. Any
  ''' failure to open or read, such as a folder or a file still locked by its writer, returns
  ''' Nothing, which the Created handler relies on.
  ''' </summary>
  Private Function MD5FromFile(ByVal f As String) As String
    Dim c As MD5 = MD5.Create()

    Try
      Using fs As FileStream = New FileStream(f, FileMode.Open, FileAccess.Read)
        Dim hashBytes() As Byte = c.ComputeHash(fs)
        Return BitConverter.ToString(hashBytes).ToLower.Replace("-", "")
      End Using
    Catch ex As Exception
    End Try

    Return Nothing
  End Function

  ''' <summary>
  ''' Hashes in 1 MiB blocks so fin_percent and Timer1 can report progress on large files. Read
  ''' errors propagate to the caller. Full blocks go through TransformBlock, and the first short
  ''' read closes the hash with TransformFinalBlock. For example, a 2.5 MiB file gives 1 MiB, 1 MiB
  ''' and then a 0.5 MiB final block, while an exact 2 MiB file ends with a zero-length final read.
  ''' </summary>
  Private Function MD5FromFile2(ByVal f As String) As String
    Dim local_hashByteSize As Integer
    Dim c As MD5 = MD5.Create()
    local_hashByteSize = 1024 * 1024
    Dim hash As String
    Dim readLen As Double = 0

    Using fs As FileStream = New FileStream(f, FileMode.Open, FileAccess.Read)
      processing_stage = 1
      Timer1.Enabled = True
      Dim totalLen As Double = fs.Length

      While True
        ' VB array bounds are upper indexes, so this buffer holds one byte more than a block; only
        ' the first block-size bytes are ever used.
        Dim buf As Byte() = New Byte(local_hashByteSize) {}
        ' バイト配列にデータを読み込む.
        Dim size As Integer = fs.Read(buf, 0, local_hashByteSize)
        '読み込んだ値が、読み込みを指定したバイト数と同じならば、次のブロックがある
        If size = local_hashByteSize Then
          ' 次のブロックあり.
          c.TransformBlock(buf, 0, local_hashByteSize, Nothing, 0)
        Else
          '読み込んだデータが規定の数に満たないならば、それが最後のブロック
          c.TransformFinalBlock(buf, 0, size)
        End If

        ' The running byte count over the stream length gives the fraction shown as the percent at
        ' stage 1.
        readLen = readLen + size
        fin_percent = readLen / totalLen

        'ファイルの終わりまで読み込んだならば、ループを抜ける
        If size < local_hashByteSize Then
          Exit While
        End If

        Application.DoEvents()
      End While

      ' Timer1 is turned off after each file, and the next file's hash turns it on again.
      Timer1.Enabled = False
      'ハッシュ値（MD5値）を取得する.
      hash = BitConverter.ToString(c.Hash).ToLower.Replace("-", "")
    End Using

    Return hash
  End Function

#End Region

#Region "データベース操作(SQLite)"
  ''' <summary>
  ''' Offers to move an existing file at the chosen path to the Recycle Bin, and gives up if
  ''' declined. It then creates the File table and a Tag table of key/value pairs that refer to File
  ''' rows through FileID, each with its indexes, on a connection it closes again.
  ''' </summary>
  Private Sub Func_DbNew()
    If File.Exists(txtDBFile.Text) Then
      If MsgBox("ファイル " & Path.GetFileName(txtDBFile.Text) & " は存在します。" & vbCrLf & "ごみ箱に移しますか ?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "ファイルの削除の確認") = MsgBoxResult.Yes Then
        My.Computer.FileSystem.DeleteFile(txtDBFile.Text, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
      Else
        Return
      End If
    End If

    con = ExConnection("Data Source=" & txtDBFile.Text)
    con.Open()
    ' ファイル テーブル
    ExNonQuery("CREATE TABLE File ( " & _
               "  FileID INTEGER PRIMARY KEY AUTOINCREMENT, " & _
               "   Length INTEGER, " & _
               "   ObjectID TEXT, " & _
               "   MD5 TEXT, " & _
               "   LastWriteTime TEXT, " & _
               "   FullName TEXT, " & _
               "   Type TEXT, " & _
               "   Descri TEXT" & _
               ");")
    ' ファイル インデックス
    ExNonQuery("CREATE INDEX File_FileID_idx ON File (FileID);" &
               "CREATE INDEX File_Length_idx ON File (Length);" &
               "CREATE INDEX File_ObjectID_idx ON File (ObjectID);" &
               "CREATE INDEX File_MD5_idx ON File (MD5);" &
               "CREATE INDEX File_LastWriteTime_idx ON File (LastWriteTime);" &
               "CREATE INDEX File_FullName_idx ON File (FullName);" &
               "CREATE INDEX File_Type_idx ON File (Type);")

    ' タグ テーブル
    ExNonQuery("CREATE TABLE Tag ( " & _
               "  TagID INTEGER PRIMARY KEY AUTOINCREMENT, " & _
               "   FileID INTEGER, " & _
               "   Key TEXT, " & _
               "   Value TEXT" & _
               ");")
    ' タグ インデックス
    ExNonQuery("CREATE INDEX Tag_TagID_idx ON Tag (TagID);" & _
               "CREATE INDEX Tag_FileID_idx ON Tag (FileID);" & _
               "CREATE INDEX Tag_Value_idx ON Tag (Value);")
    con.Close()

    Logging("データベースを作成しました。")
  End Sub

  Private Sub Func_DbOptimize()
    Logging("データベースの最適化開始")

    con = ExConnection("Data Source=" & txtDBFile.Text)
    con.Open()
    ' VACUUM rebuilds the database file and REINDEX rebuilds every index, both in one command.
    ExNonQuery("VACUUM; REINDEX;")
    con.Close()

    Logging("データベースの最適化終了")
  End Sub

#End Region

#Region "高速ファイル操作"
  ''' <summary>
  ''' Packs the fields as in the Windows CTL_CODE macro: device type shifted left 16, access 14,
  ''' function 2, plus method. For example, FSCTL_CREATE_OR_GET_OBJECT_ID is 9·65536 + 48·4 =
  ''' 0x900C0, and FSCTL_GET_OBJECT_ID is 0x9009C.
  ''' </summary>
  Private Function CTL_CODE(ByVal DeviceType As Long, ByVal Func As Long, ByVal Method As Long, ByVal Access As Long) As Long
    Return DeviceType * 2 ^ 16 Or Access * 2 ^ 14 Or Func * 2 ^ 2 Or Method
  End Function

  Private Function FSCTL_GET_OBJECT_ID() As Long
    Return CTL_CODE(FILE_DEVICE_FILE_SYSTEM, 39, METHOD_BUFFERED, FILE_ANY_ACCESS)
  End Function

  Private Function FSCTL_CREATE_OR_GET_OBJECT_ID() As Long
    Return CTL_CODE(FILE_DEVICE_FILE_SYSTEM, 48, METHOD_BUFFERED, FILE_ANY_ACCESS)
  End Function

  ''' <summary>
  ''' Opens the path with no data access, only to query it, and asks NTFS for the object ID, which
  ''' creates one if the file has none. The first 16 bytes of the 64-byte result are the ID, and
  ''' each byte is appended with Hex, in upper case and without leading zeros. Stored rows carry
  ''' keys in this exact form, so any change to the format stops existing rows from matching. The
  ''' error code is read before Close, and the exception is thrown only after the buffer is freed.
  ''' </summary>
  Public Function GetObjectID(ByVal _f As String) As String
    Dim bytesReturned As Integer
    Dim hFile As Microsoft.Win32.SafeHandles.SafeFileHandle
    Dim bufObjID As IntPtr = Marshal.AllocHGlobal(64)
    Dim idStr As StringBuilder
    Dim success As Boolean

    hFile = Win32.CreateFile(_f, 0, Win32.EFileShare.FILE_SHARE_READ Or Win32.EFileShare.FILE_SHARE_WRITE, Nothing, Win32.ECreationDisposition.OPEN_EXISTING, Win32.EFileAttributes.FILE_ATTRIBUTE_NORMAL, Nothing)
    success = Win32.DeviceIoControl(hFile, FSCTL_CREATE_OR_GET_OBJECT_ID, Nothing, 0, bufObjID, 64, bytesReturned, Nothing)
    Dim lastError As Integer = Marshal.GetLastWin32Error()
    hFile.Close()

    idStr = New StringBuilder

    For i As Integer = 0 To 15
      idStr.Append(Hex(Marshal.ReadByte(bufObjID, i)))
    Next
    Marshal.FreeHGlobal(bufObjID)

    If Not success Then Throw New System.ComponentModel.Win32Exception(lastError)
    Return idStr.ToString
  End Function

#End Region

#Region "clsConf(設定)"

  ''' <summary>
  ''' Serializable so SoapFormatter can write it; ReadConf looks these field names up as element
  ''' names.
  ''' </summary>
  <Serializable()> _
  Public Class clsConf
    Public DBFile As String
    Public WatchDir As String
    Public IconCacheDir As String
    Public IsWatching As Boolean
  End Class

  ''' <summary>
  ''' A missing or unreadable settings file, or one ReadConf rejects, falls back to the defaults
  ''' next to the executable with watching off.
  ''' </summary>
  Private Sub LoadConf()
    Try
      Using cf As New FileStream(confFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        conf = ReadConf(cf)
      End Using

      txtDBFile.Text = conf.DBFile
      txtWatchDir.Text = conf.WatchDir
      txtIconCacheDir.Text = conf.IconCacheDir
      chkCheck.Checked = conf.IsWatching
    Catch ex As Exception
      txtDBFile.Text = Application.StartupPath & "\browsex.db"
      txtWatchDir.Text = "C:\"
      txtIconCacheDir.Text = Application.StartupPath & "\cache\"

      chkCheck.Checked = False
      conf.IsWatching = False
    End Try
  End Sub

  ''' <summary>
  ''' Reads the SOAP XML that SaveConf writes by walking its elements instead of deserializing it.
  ''' DTDs are ignored and no resolver is set, so nothing outside the file is loaded.
  ''' </summary>
  Private Function ReadConf(ByVal cf As Stream) As clsConf
    Dim settings As New XmlReaderSettings
    settings.DtdProcessing = DtdProcessing.Ignore
    settings.XmlResolver = Nothing
    Dim doc As New XmlDocument
    doc.XmlResolver = Nothing
    doc.PreserveWhitespace = True
    Using xr As XmlReader = XmlReader.Create(cf, settings)
      doc.Load(xr)
    End Using

    ' SoapFormatter writes the object as the first element inside Body; its name must end in
    ' clsConf or the file is rejected.
    Dim node As XmlNode = doc.SelectSingleNode("/*[local-name()='Envelope']/*[local-name()='Body']/*[1]")
    If node Is Nothing OrElse Not node.LocalName.EndsWith("clsConf") Then
      Throw New InvalidDataException(confFile)
    End If

    Dim c As New clsConf
    c.DBFile = ConfValue(doc, node, "DBFile")
    c.WatchDir = ConfValue(doc, node, "WatchDir")
    c.IconCacheDir = ConfValue(doc, node, "IconCacheDir")
    Dim watching As String = ConfValue(doc, node, "IsWatching")
    ' A missing value means False. XmlConvert accepts "true", "false", "1" and "0", and anything
    ' else throws, which sends LoadConf to its defaults.
    c.IsWatching = watching IsNot Nothing AndAlso XmlConvert.ToBoolean(watching.Trim())
    Return c
  End Function

  ''' <summary>
  ''' Finds the direct child element with this local name and returns its text. A missing element,
  ''' or one with a null attribute of "1", gives Nothing. An href such as "#ref-3" is followed to
  ''' the element anywhere in the document whose id is "ref-3", and Nothing is returned if no
  ''' element has that id.
  ''' </summary>
  Private Function ConfValue(ByVal doc As XmlDocument, ByVal node As XmlNode, ByVal name As String) As String
    Dim e As XmlElement = Nothing
    For Each child As XmlNode In node.ChildNodes
      If child.NodeType = XmlNodeType.Element AndAlso child.LocalName = name Then
        e = DirectCast(child, XmlElement)
        Exit For
      End If
    Next
    If e Is Nothing Then Return Nothing
    For Each a As XmlAttribute In e.Attributes
      If a.LocalName = "null" AndAlso a.Value = "1" Then Return Nothing
    Next
    If e.HasAttribute("href") Then
      Dim id As String = e.GetAttribute("href").TrimStart("#"c)
      e = Nothing
      For Each el As XmlElement In doc.GetElementsByTagName("*")
        If el.GetAttribute("id") = id Then
          e = el
          Exit For
        End If
      Next
      If e Is Nothing Then Return Nothing
    End If
    Return e.InnerText
  End Function

  ''' <summary>
  ''' Copies the current box values into conf and overwrites the settings file with its SOAP form; a
  ''' failure is reported in a message box.
  ''' </summary>
  Public Sub SaveConf()
    Dim sf As New SoapFormatter

    conf.DBFile = txtDBFile.Text
    conf.WatchDir = txtWatchDir.Text
    conf.IconCacheDir = txtIconCacheDir.Text
    conf.IsWatching = chkCheck.Checked

    Try
      Using cf As New FileStream(confFile, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
        sf.Serialize(cf, conf)
      End Using
    Catch ex As Exception
      MsgBox("設定ファイルを書き込めませんでした")
    End Try
  End Sub

#End Region

End Class
