''' <summary>
''' browsex's Form1 as the program runs it (its default instance, which Form3 reaches), on a
''' catalogue that agentx makes from a small folder, beside the programs.
''' </summary>
Public Class BrowsexTests
    Implements IDisposable

    Private ReadOnly dir As String = NewTempDir()
    ''' <summary>
    ''' The catalogue lies beside the program, where browsex looks for it; each test rebuilds it.
    ''' </summary>
    Private ReadOnly db As String = Path.Combine(Application.StartupPath, "browsex.db")
    Private ReadOnly form As browsex.Form1

    Public Sub New()
        ' 1024 bytes shows as bytes and 1025 rounds up to 2 KB. The copy has the same MD5 as
        ' alpha. The quote and apostrophe in the last name test escaping.
        File.WriteAllText(Path.Combine(dir, "alpha.txt"), New String("a"c, 1024))
        File.WriteAllText(Path.Combine(dir, "beta.txt"), New String("b"c, 1025))
        File.WriteAllText(Path.Combine(dir, "copy of alpha.txt"), New String("a"c, 1024))
        File.WriteAllText(Path.Combine(dir, "say ""hi"" it's.txt"), "q")
        Using bm As New Drawing.Bitmap(40, 20)
            bm.Save(Path.Combine(dir, "gamma.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Any stale catalogue and browsex's saved settings are removed, so each test starts from
        ' the defaults.
        File.Delete(db)
        File.Delete(Path.Combine(Application.StartupPath, "conf.xml"))
        ' The templates lie beside the program, as the build lays them out.
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tmpl"), Path.Combine(Application.StartupPath, "tmpl"), True)
        ' agentx builds the catalogue the browser reads: a new database, then one scan of dir.
        Dim agent As New agentx.Form1
        agent.Show()
        agent.txtDBFile.Text = db
        agent.txtWatchDir.Text = dir
        agent.txtIconCacheDir.Text = Path.Combine(Application.StartupPath, "cache")
        agent.mnuFileNewDb.PerformClick()
        agent.btnAdd.PerformClick()
        agent.Close()
        form = Start()
    End Sub

    Private Function Start() As browsex.Form1
        ' The default instance is used because Form3 and the page's handlers reach this same
        ' object.
        Dim f = browsex.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    Private Sub Restart()
        form.Close()
        ' With the default instance cleared, the next access builds a fresh Form1, which reads its
        ' saved settings again.
        browsex.My.MyProject.Forms.Form1 = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Restart()
        Directory.Delete(dir, True)
    End Sub

    Private ReadOnly Property Page As HtmlDocument
        Get
            ' The page is read through the default instance, so after Restart and Start it follows
            ' the new form.
            Return browsex.My.MyProject.Forms.Form1.WebBrowser1.Document
        End Get
    End Property

    ''' <summary>The names in the list, in the order shown.</summary>
    Private Function Names() As String()
        ' Names are the texts of links whose Id starts with FILE_, in page order.
        Return Links("FILE_").Select(Function(a) a.InnerText).ToArray()
    End Function

    Private Function Links(prefix As String) As IEnumerable(Of HtmlElement)
        Return Page.GetElementsByTagName("A").Cast(Of HtmlElement).Where(Function(a) a.Id.StartsWith(prefix)).ToList()
    End Function

    Private Function Id(name As String) As String
        ' The apostrophe is doubled so that the quoted name matches.
        Return Query(db, "SELECT FileID FROM File WHERE FullName = '" & Path.Combine(dir, name).Replace("'", "''") & "'").ToString()
    End Function

    Private Function Tags(name As String) As String
        ' Tags are joined by spaces in TagID order; when a file has none, Convert.ToString turns
        ' the DBNull into "".
        Return Convert.ToString(Query(db, "SELECT group_concat(Value, ' ') FROM (SELECT Value FROM Tag WHERE FileID = " & Id(name) & " ORDER BY TagID)"))
    End Function

    Private Sub Click(elementId As String)
        Page.GetElementById(elementId).RaiseEvent("onclick")
    End Sub

    Private Sub Check(ParamArray names As String())
        For Each n In names
            ' CHECKED is set before the click, because raising onclick does not toggle the box;
            ' the page's handler reads the state.
            Page.GetElementById("CHK_" & Id(n)).SetAttribute("CHECKED", "TRUE")
            Click("CHK_" & Id(n))
        Next
    End Sub

    Private Sub Submit(text As String)
        form.cmbForm.Text = text
        form.btnSubmit.PerformClick()
    End Sub

    Private Sub EditTags(name As String, words As String)
        ' The first click opens the tag form; the second, after the value is set, saves it.
        Click("EDIT_" & Id(name))
        Assert.Equal("DISPLAY: block", Page.GetElementById("TAGFORM_" & Id(name)).Style)
        Page.GetElementById("TAGFORM_" & Id(name)).SetAttribute("VALUE", words)
        Click("EDIT_" & Id(name))
    End Sub

    Private Function RowText(name As String) As String
        ' The link sits in a cell, so its grandparent is the row.
        Return Page.GetElementById("FILE_" & Id(name)).Parent.Parent.InnerText
    End Function

    <Fact>
    Public Sub StartListsEveryFileWithItsIconAndTotals()
        Assert.Equal({"alpha.txt", "beta.txt", "copy of alpha.txt", "gamma.png", "say ""hi"" it's.txt"}, Names())
        For Each img In Page.GetElementsByTagName("IMG").Cast(Of HtmlElement)
            ' Backslashes are turned into slashes so that the path resolves on Unix.
            Assert.True(File.Exists(img.GetAttribute("src").Replace("\"c, "/"c)))
            Assert.Equal("32", img.GetAttribute("WIDTH"))
        Next
        ' Five objects, with the total shown in KB.
        Assert.StartsWith("5 個のオブジェクト 4 KB", form.lblStatus1.Text)
    End Sub

    <Fact>
    Public Sub SettingsAreKeptAcrossARestart()
        ' The size unit, icon size and sort order must all survive the restart; by size, the
        ' largest file, beta.txt, comes first.
        form.mnuViewUnitKilo.PerformClick()
        form.mnuViewIconSize64.PerformClick()
        form.mnuViewBySize.PerformClick()
        Restart()
        Start()

        Assert.True(browsex.My.MyProject.Forms.Form1.mnuViewUnitKilo.Checked)
        Assert.True(browsex.My.MyProject.Forms.Form1.mnuViewIconSize64.Checked)
        Assert.Equal("beta.txt", Names()(0))
    End Sub

    <Fact>
    Public Sub SearchByNameAndsWordsExcludesAndSwitchesByPrefix()
        ' Words are ANDed, "-" excludes, and a ":TAG" or ":File" prefix switches the mode; ":File
        ' BETA" shows that the name match ignores case.
        Submit("alpha")
        Assert.Equal({"alpha.txt", "copy of alpha.txt"}, Names())
        Submit("alpha -copy")
        Assert.Equal({"alpha.txt"}, Names())
        ' No tags exist yet, so tag search finds nothing.
        Submit(":TAG alpha")
        Assert.Equal("タグ名", form.sbtnForm.Text)
        Assert.Empty(Names())
        Submit(":File BETA")
        Assert.Equal("ファイル名", form.sbtnForm.Text)
        Assert.Equal({"beta.txt"}, Names())
        Submit("")
        Assert.Equal(5, Names().Length)
        ' History stores the query as typed, prefix included.
        Assert.Equal(":File BETA", form.cmbForm.Items(1))
    End Sub

    <Fact>
    Public Sub HistoryKeepsTheLatestTwenty()
        For i = 1 To 25
            Submit("a" & i)
        Next
        ' Of 25 searches only 20 are kept, newest first.
        Assert.Equal(20, form.cmbForm.Items.Count)
        Assert.Equal("a25", form.cmbForm.Items(0))
    End Sub

    <Fact>
    Public Sub InlineTagEditSavesTwiceInARow()
        ' A double space between words leaves no empty tag.
        EditTags("alpha.txt", "Photo  red")
        Assert.Equal("Photo red", Tags("alpha.txt"))
        Assert.Equal({"Photo", "red"}, Links("TAG_").Select(Function(a) a.InnerText).Where(Function(t) t <> "").ToArray())
        ' The form hides again after saving, and a second edit replaces the tags.
        Assert.Equal("DISPLAY: none", Page.GetElementById("TAGFORM_" & Id("alpha.txt")).Style)

        EditTags("alpha.txt", "blue")
        Assert.Equal("blue", Tags("alpha.txt"))
    End Sub

    <Fact>
    Public Sub TagSearchFindsTagsAsWrittenAndTagLinksSearch()
        EditTags("beta.txt", "Photo")
        form.mnuFormSearchTag.PerformClick()
        ' The tag is found as written in tag mode.
        Submit("Photo")
        Assert.Equal({"beta.txt"}, Names())

        Submit("")
        ' Clicking a tag link runs a tag search and puts the tag in the search box.
        Links("TAG_").First(Function(a) a.InnerText = "Photo").RaiseEvent("onclick")
        Assert.Equal({"beta.txt"}, Names())
        Assert.Equal("Photo", form.cmbForm.Text)
    End Sub

    <Fact>
    Public Sub SortFlipsOnEachClickAndShowsTheArrow()
        ' The first click sorts by size descending (beta, 1025 bytes); the second sorts ascending
        ' (the 1-byte file).
        Click("COL_Length")
        Assert.Equal("beta.txt", Names()(0))
        Assert.Contains("サイズ▼", Page.Body.InnerText.Replace(" ", ""))
        Click("COL_Length")
        Assert.Equal("say ""hi"" it's.txt", Names()(0))
        Assert.Contains("サイズ▲", Page.Body.InnerText.Replace(" ", ""))

        form.mnuViewByName.PerformClick()
        Assert.Equal("say ""hi"" it's.txt", Names()(0))
        Assert.True(form.mnuViewByName.Checked)

        ' MD5s: say… 7694…, alpha c9a3…, beta e941…
        Dim byMD5 = {"say ""hi"" it's.txt", "alpha.txt", "beta.txt"}
        form.mnuViewByMD5.PerformClick()
        ' Only the three files whose MD5 order the comment above shows are compared; a second
        ' click reverses them.
        Assert.Equal(byMD5, Names().Where(Function(n) byMD5.Contains(n)).ToArray())
        Assert.Contains("MD5▲", Page.Body.InnerText.Replace(" ", ""))
        form.mnuViewByMD5.PerformClick()
        Assert.Equal(byMD5.Reverse(), Names().Where(Function(n) byMD5.Contains(n)).ToArray())
        Assert.Contains("MD5▼", Page.Body.InnerText.Replace(" ", ""))
        Assert.True(form.mnuViewByMD5.Checked)
        Assert.False(form.mnuViewByName.Checked)
    End Sub

    <Fact>
    Public Sub SelectionIsCountedInTheStatusBar()
        Check("alpha.txt")
        Assert.EndsWith("1 個のオブジェクトを選択", form.lblStatus1.Text)
        ' Clicking the header box checks all five rows.
        Page.GetElementById("CHKALL").SetAttribute("CHECKED", "TRUE")
        Click("CHKALL")
        Assert.EndsWith("5 個のオブジェクトを選択", form.lblStatus1.Text)
        form.mnuEditSelectInvert.PerformClick()
        ' Inverting an all-checked list leaves nothing checked.
        Assert.DoesNotContain("選択", form.lblStatus1.Text)
        form.mnuEditSelectAll.PerformClick()
        Assert.EndsWith("5 個のオブジェクトを選択", form.lblStatus1.Text)
        form.btnRenew.PerformClick()
        ' A refresh clears the selection.
        Assert.DoesNotContain("選択", form.lblStatus1.Text)
    End Sub

    <Fact>
    Public Sub BulkTaggingAddsOrOverwritesOnCheckedRows()
        Check("alpha.txt", "beta.txt")
        form.mnuFormTagAdd.PerformClick()
        ' Leading, trailing and doubled spaces are dropped.
        Submit(" x  y ")
        Assert.Equal("x y", Tags("alpha.txt"))
        Assert.Equal("x y", Tags("beta.txt"))

        ' The page is redrawn after each submit, so rows are checked again; adding appends z.
        Check("alpha.txt")
        Submit("z")
        Assert.Equal("x y z", Tags("alpha.txt"))

        ' Name search with an empty query lists everything again.
        form.mnuFormSearchName.PerformClick()
        Submit("")
        Check("beta.txt")
        ' Write mode replaces beta's tags only.
        form.mnuFormTagWrite.PerformClick()
        Submit("w")
        Assert.Equal("w", Tags("beta.txt"))
        Assert.Equal("x y z", Tags("alpha.txt"))
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesCheckedRowsAndTheirTags()
        EditTags("alpha.txt", "t")
        Check("alpha.txt", "beta.txt")
        AnswerDialog(DialogResult.No)
        form.mnuFileDel.PerformClick()
        ' Answering No deletes nothing.
        Assert.Equal(5, Names().Length)

        AnswerDialog(DialogResult.Yes)
        form.btnDel.PerformClick()
        Assert.Equal({"copy of alpha.txt", "gamma.png", "say ""hi"" it's.txt"}, Names())
        ' alpha's tag went with its row.
        Assert.Equal(0L, Query(db, "SELECT COUNT(*) FROM Tag"))
    End Sub

    <Fact>
    Public Sub CancelStopsADeletion()
        form.mnuEditSelectAll.PerformClick()
        ' Form3 is the progress window; cancel is clicked when its label first changes.
        Dim progress = browsex.My.MyProject.Forms.Form3
        Dim cancelAtFirst As EventHandler = Sub() progress.btnCancel.PerformClick()
        AddHandler progress.Label1.TextChanged, cancelAtFirst
        AnswerDialog(DialogResult.Yes)
        form.btnDel.PerformClick()
        RemoveHandler progress.Label1.TextChanged, cancelAtFirst

        ' Only the first file was deleted before the cancel took effect.
        Assert.Equal(4L, Query(db, "SELECT COUNT(*) FROM File"))
        Assert.False(progress.Visible)
    End Sub

    <Fact>
    Public Sub TagCloudSizesTagsByUseAndSearchesOnClick()
        EditTags("alpha.txt", "x y")
        EditTags("beta.txt", "x")
        form.btnTagCloud.PerformClick()
        Dim x = Links("TAG_").First(Function(a) a.InnerText = "x")
        ' x is used twice and y once, so x is drawn larger.
        Assert.Equal("font-size:72pt", x.Parent.Style)
        Assert.Equal("font-size:40pt", Links("TAG_").First(Function(a) a.InnerText = "y").Parent.Style)

        x.RaiseEvent("onclick")
        ' Clicking a cloud tag lists the files that carry it.
        Assert.Equal({"alpha.txt", "beta.txt"}, Names())
    End Sub

    <Fact>
    Public Sub SameMd5ListsTheCopies()
        form.mnuToolsSameMD5.PerformClick()
        ' The two files with the same contents share an MD5.
        Assert.Equal({"alpha.txt", "copy of alpha.txt"}, Names().OrderBy(Function(n) n).ToArray())
    End Sub

    <Fact>
    Public Sub ViewOptionsChangeThePage()
        form.mnuViewFullPath.PerformClick()
        ' Full-path view shows the whole path in place of the name.
        Assert.Equal(Path.Combine(dir, "alpha.txt"), Names()(0))

        form.mnuViewThumbnails.PerformClick()
        ' The thumbnail view lays out the files without a table.
        Assert.Equal(0, Page.GetElementsByTagName("TABLE").Count)
        Assert.Equal(5, Names().Length)

        form.mnuViewIconSize128.PerformClick()
        Assert.All(Page.GetElementsByTagName("IMG").Cast(Of HtmlElement), Sub(i) Assert.Equal("128", i.GetAttribute("WIDTH")))
        form.btnRenew.PerformClick()
        ' A refresh keeps the chosen icon size.
        Assert.All(Page.GetElementsByTagName("IMG").Cast(Of HtmlElement), Sub(i) Assert.Equal("128", i.GetAttribute("WIDTH")))
    End Sub

    <Fact>
    Public Sub SizesFollowTheUnit()
        Assert.Contains("1,024 B", RowText("alpha.txt"))
        ' In the default unit, 1025 bytes rounds up to 2 KB.
        Assert.Contains("2 KB", RowText("beta.txt"))
        form.mnuViewUnitKilo.PerformClick()
        form.btnRenew.PerformClick()
        ' The kilo unit turns 1024 bytes into 1 KB.
        Assert.Contains("1 KB", RowText("alpha.txt"))
        form.mnuViewUnitByte.PerformClick()
        form.btnRenew.PerformClick()
        Assert.Contains("1,025 B", RowText("beta.txt"))
    End Sub

    <Fact>
    Public Sub ExportWritesCsvAndSqlWithQuotesDoubled()
        ' SaveAs sets the save dialog's answer in advance.
        SaveAs(Path.Combine(dir, "out.csv"))
        form.mnuFileExportCsv.PerformClick()
        Dim csv = File.ReadAllText(Path.Combine(dir, "out.csv"))
        ' In CSV each double quote in a field is doubled.
        Assert.Contains("/say """"hi"""" it's.txt"",", csv)

        SaveAs(Path.Combine(dir, "out.sql"))
        form.mnuFileExportSql.PerformClick()
        Dim sql = File.ReadAllText(Path.Combine(dir, "out.sql"))
        ' In SQL each apostrophe is doubled.
        Assert.Contains("/say ""hi"" it''s.txt', '.txt', '');", sql)
        ' One INSERT per file: five.
        Assert.Equal(5, sql.Split({"INSERT INTO File "}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub AboutBoxAndHashShareMessageShow()
        AnswerDialog(DialogResult.OK)
        form.mnuHelpAbout.PerformClick()
        ' The about box is browsex's Form2.
        Assert.Contains("browsex", CType(LastDialog, browsex.Form2).TextBox1.Text)

        AnswerDialog(DialogResult.OK)
        form.mnuHashShareComDownload.PerformClick()
        Assert.Contains("MessageBox", LastDialog.GetType().Name)
    End Sub

    <Fact>
    Public Sub ClearAndRefreshTheSearchBox()
        Submit("beta")
        ' Clear empties the box, and a refresh then lists every file.
        form.btnClear.PerformClick()
        Assert.Equal("", form.cmbForm.Text)
        form.btnRenew.PerformClick()
        Assert.Equal(5, Names().Length)
    End Sub
End Class
