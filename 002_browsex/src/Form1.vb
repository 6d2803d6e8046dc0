' Provides a file browser over a SQLite catalogue of files and their tags. Search text is turned
' into SQL against the File and Tag tables, each result row is filled into HTML templates, and the
' page is shown in a WebBrowser control. Clicks inside that page come back to HtmlLink_Click and
' are routed by the element's id prefix. Renew is the one render path: it fills the shared _sbHtml
' buffer through Header, Files and Footer, and DocumentCompleted then rebinds click handlers and
' icon widths. Checkbox state lives only in the page, so _selected_num must be recounted before
' bulk tagging or deletion uses it, and all queries share the single connection opened at load.
Imports System.Data.SQLite
Imports System.Text
Imports System.IO
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices


Public Class Form1

    ''' <summary>
    ''' The one open connection that ExNonQuery, ExReader, ExReaderRead and ExScalar all use; it
    ''' must be opened in Form1_Load before the first render runs any query.
    ''' </summary>
    Private con As SQLiteConnection

    ''' <summary>
    ''' Stored in sbtnForm.Tag by FormMode; btnSubmit_Click reads it to choose between searching and
    ''' bulk tagging.
    ''' </summary>
    Enum eFormMode
        SearchFileName
        SearchTagName
        TagInsert
        TagOverwrite
    End Enum

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Shared output buffer that Renew clears and then fills in order: header, one item per row,
    ''' footer.
    ''' </summary>
    Private _sbHtml As New StringBuilder
    Private _db_file = Application.StartupPath & "\browsex.db"

    Private _num_rows As Integer

    Private _conf_file = Application.StartupPath & "\conf.xml"

    ''' <summary>
    ''' Passed to PathFromString, which loops 0 To this value, so 2 gives three single-character
    ''' folder levels under the icon cache.
    ''' </summary>
    Private _cache_dir_level = 2

    Private _tmpl_header As String

    Private _tmpl_item As String

    Private _tmpl_footer As String

    Private _arrow As String

    Private _name_arrow As String

    Private _lastwritetime_arrow As String

    Private _type_arrow As String

    Private _length_arrow As String

    Private _md5_arrow As String

    ''' <summary>
    ''' Progress counters for MulTagging, read by Timer2_Tick while DoEvents lets the timer fire
    ''' during the loop.
    ''' </summary>
    Private _done_num As Integer

    ''' <summary>
    ''' Count of checked row checkboxes, set only by Func_CountCheckedBox and reset to 0 by each
    ''' render; Func_Del and MulTagging use it as the progress bar maximum.
    ''' </summary>
    Private _selected_num As Integer

    Private _processing_value As String

    ''' <summary>
    ''' Double so that the sum of every Length in a result set does not overflow before Func_Unit
    ''' formats it.
    ''' </summary>
    Private _total_length As Double

    ''' <summary>
    ''' Ends the program at once when the database file is missing. The order matters: the
    ''' connection is opened before Func_ItemView, because that call renders and so runs queries.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not File.Exists(_db_file) Then
            MsgBox("データベースファイルが見つかりません。" & vbCrLf & _
                   "agentx で作成して下さい。")
            End
        End If
        LoadConf()
        con = ExOpen("Data Source=" & _db_file)
        Func_ItemView("Details")
        Func_SetIconSize(conf.IconSize)
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveConf()
    End Sub

    ''' <summary>
    ''' Layout of the browser is held during a drag-resize and resumed once at the end, so it is not
    ''' recomputed on every intermediate size.
    ''' </summary>
    Private Sub Form1_ResizeBegin(sender As Object, e As System.EventArgs) Handles MyBase.ResizeBegin
        WebBrowser1.SuspendLayout()
    End Sub

    Private Sub Form1_ResizeEnd(sender As Object, e As System.EventArgs) Handles MyBase.ResizeEnd
        WebBrowser1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Every search, sort or view change ends here. The text goes to the front of the history list,
    ''' which is cut to 20 entries; the same text can appear more than once because earlier copies
    ''' are not removed.
    ''' </summary>
    Private Sub Renew(text As String)
        TabPage1.Text = text
        cmbForm.Items.Insert(0, text)
        If cmbForm.Items.Count > 20 Then
            cmbForm.Items.RemoveAt(20)
        End If
        _sbHtml.Length = 0
        Header()
        Files(text)
        Footer()
        WebBrowser1.DocumentText = _sbHtml.ToString
    End Sub

    ''' <summary>
    ''' Fills the header template's arrow placeholders from the fields that Func_Sort sets; until
    ''' Func_Sort first runs those fields are unset and the placeholders become empty.
    ''' </summary>
    Private Sub Header()
        Dim sbHeader As New StringBuilder
        sbHeader.Append(_tmpl_header)
        sbHeader.Replace("{$STARTUPPATH}", Application.StartupPath)
        sbHeader.Replace("{$NAME_ARROW}", _name_arrow)
        sbHeader.Replace("{$LASTWRITETIME_ARROW}", _lastwritetime_arrow)
        sbHeader.Replace("{$TYPE_ARROW}", _type_arrow)
        sbHeader.Replace("{$LENGTH_ARROW}", _length_arrow)
        sbHeader.Replace("{$MD5_ARROW}", _md5_arrow)
        _sbHtml.Append(sbHeader)
    End Sub

    Private Sub Footer()
        _sbHtml.Append(_tmpl_footer)

    End Sub

    ''' <summary>
    ''' Builds and runs the query for the search text, appending one filled item template per row
    ''' and keeping the row count and byte total for the status bar.
    ''' </summary>
    Private Sub Files(text As String)
        cmbForm.Text = text
        ' The prefixes switch the mode in any case, so ":FILE" also works. The search terms keep
        ' their case, since a tag is compared exactly as it was written.

        '-------------------------------------------------------------------------- Search Mode
        If text.ToLower.StartsWith(":file") Then
            ' The prefix switches the form mode so that the check on sbtnForm.Text below picks the
            ' matching query style.
            FormMode(eFormMode.SearchFileName)
            text = text.Substring(":file".Length)
        End If
        If text.ToLower.StartsWith(":tag") Then
            FormMode(eFormMode.SearchTagName)
            text = text.Substring(":tag".Length)
        End If

        Dim sdr As SQLiteDataReader
        Dim sSearch As String = ""
        Dim sSql As String = ""
        ' The totals are rebuilt on every render, and the status bar reads them afterward. A new
        ' page has nothing checked.
        _total_length = 0
        _num_rows = 0
        _selected_num = 0
        ' Lists only files whose MD5 appears in more than one row; this branch uses no ORDER BY,
        ' so the sort setting has no effect on it.
        If text.ToLower = ":samemd5" Then
            sSql = "SELECT * FROM File WHERE MD5 IN (SELECT MD5 FROM File GROUP BY MD5 HAVING COUNT(MD5) > 1)"
        Else
            Dim sNot As String
            Dim s As String
            ' The query style follows the label that FormMode sets, not the prefix alone, so plain
            ' text is searched in whichever mode is current.
            If sbtnForm.Text = "ファイル名" Then
                '-------------------------------------------------------------------------- File Name List
                For Each s In text.Split(" ")
                    ' Split on single spaces gives empty pieces for repeated spaces, which are
                    ' skipped here.
                    If String.IsNullOrEmpty(s) Then Continue For
                    sNot = ""
                    ' A leading "-" turns the term into an exclusion. Example: "foo -bar" gives
                    ' "File.FileID IN (... like '%foo%') AND File.FileID NOT IN (... like '%bar%')
                    ' AND ", closed by the 1 = 1 below.
                    If s.StartsWith("-") Then
                        s = s.TrimStart("-")
                        sNot = "NOT"
                    End If
                    ' Single quotes are doubled so the term stays inside the SQL string literal;
                    ' the like pattern matches the term anywhere in the full path.
                    sSearch = sSearch & _
                              "File.FileID " & sNot & " IN (SELECT File.FileID FROM File WHERE FullName like '%" & s.Trim.Replace("'", "''") & "%') AND "
                Next
            Else
                '-------------------------------------------------------------------------- Tag List
                For Each s In text.Split(" ")
                    If String.IsNullOrEmpty(s) Then Continue For
                    sNot = ""
                    If s.StartsWith("-") Then
                        s = s.TrimStart("-")
                        sNot = "NOT"
                    End If
                    ' Tag terms need an exact Value match, unlike file name terms, which match any
                    ' substring.
                    sSearch = sSearch & _
                              "File.FileID " & sNot & " IN (SELECT Tag.FileID FROM Tag WHERE Value = '" & s.Trim.Replace("'", "''") & "') AND "
                Next
            End If
            ' Closes the trailing AND of the last term; with no terms at all the WHERE reduces to
            ' 1 = 1 and every file is listed.
            sSearch = sSearch & "1 = 1 "

            ' Sort and Order come from conf and are written into the SQL as they stand; Func_Sort
            ' keeps Order to ASC or DESC.
            sSql = "SELECT * FROM File WHERE " & sSearch & " ORDER BY " & conf.Sort & " " & conf.Order
        End If
        sdr = ExReader(sSql)
        While sdr.Read
            _total_length = _total_length + sdr("Length")
            _num_rows = _num_rows + 1
            Dim sbTagLink As New StringBuilder
            Dim sbTagText As New StringBuilder

            TagLink(sdr("FileID"), sbTagLink, sbTagText)
            Dim sbBody As New StringBuilder
            sbBody.Append(_tmpl_item)
            ' Icon path is the cache folder plus one folder per leading MD5 character plus the
            ' full MD5. Example: MD5 "abc123..." gives "cache\a\b\c\abc123....png".
            sbBody.Replace("{$ICONURL}", System.Net.WebUtility.HtmlEncode(conf.IconCacheDir & PathFromString(sdr("MD5"), _cache_dir_level) & sdr("MD5") & ".png"))
            sbBody.Replace("{$FILEID}", sdr("FileID"))
            sbBody.Replace("{$FULLNAME}", System.Net.WebUtility.HtmlEncode(sdr("FullName").ToString))
            ' The full-path menu setting is read at render time, so changing it needs a new Renew
            ' to take effect.
            If mnuViewFullPath.Checked Then
                sbBody.Replace("{$FILENAME}", System.Net.WebUtility.HtmlEncode(sdr("FullName").ToString))
            Else
                sbBody.Replace("{$FILENAME}", System.Net.WebUtility.HtmlEncode(Path.GetFileName(sdr("FullName").ToString)))
            End If
            sbBody.Replace("{$LASTWRITETIME}", sdr("LastWriteTime"))
            sbBody.Replace("{$TYPE}", System.Net.WebUtility.HtmlEncode(sdr("Type").ToString))
            sbBody.Replace("{$LENGTH}", Func_Unit(sdr("Length"), conf.UnitMode))
            sbBody.Replace("{$MD5}", System.Net.WebUtility.HtmlEncode(sdr("MD5").ToString))
            sbBody.Replace("{$DESCRI}", System.Net.WebUtility.HtmlEncode(sdr("Descri").ToString))
            sbBody.Replace("{$TAGLINK}", sbTagLink.ToString)
            sbBody.Replace("{$TAGTEXT}", sbTagText.ToString)
            _sbHtml.Append(sbBody)
        End While
        ' Closed before StatusBarText so the reader is released before anything else can query the
        ' connection.
        sdr.Close()
        StatusBarText()
    End Sub

    ''' <summary>
    ''' Reads the totals left by the latest Files run and the latest checkbox count; the selection
    ''' part is shown only when at least one box is checked.
    ''' </summary>
    Private Sub StatusBarText()
        lblStatus1.Text = _num_rows.ToString & " 個のオブジェクト " & Func_Unit(_total_length, conf.UnitMode) & " "
        If _selected_num > 0 Then
            lblStatus1.Text &= _selected_num & " 個のオブジェクトを選択"
        End If
    End Sub


    ''' <summary>
    ''' Returns the first num+1 characters, each followed by a backslash. Example: "abc123", 2 gives
    ''' "a\b\c\". The string must be longer than num, or Substring throws.
    ''' </summary>
    Private Function PathFromString(s As String, num As Integer)
        Dim sb As New StringBuilder
        For i As Integer = 0 To num
            sb.Append(s.Substring(i, 1) & "\")
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Appends to both builders for every tag row of one file: a clickable anchor whose id carries
    ''' the TagID, and plain space-separated tag text for the template's text slot.
    ''' </summary>
    Private Sub TagLink(fileid As String, ByRef taglink As StringBuilder, ByRef tagtext As StringBuilder)
        Dim sdr As SQLiteDataReader = ExReader("SELECT * FROM Tag WHERE FileID = '" & fileid.Replace("'", "''") & "'")
        While sdr.Read
            taglink.Append("<a href=""JavaScript:void(0)"" class=""Tag"" id=""TAG_" & System.Net.WebUtility.HtmlEncode(sdr("TagID").ToString) & """>" & System.Net.WebUtility.HtmlEncode(sdr("Value").ToString) & "</a> ")
            tagtext.Append(System.Net.WebUtility.HtmlEncode(sdr("Value").ToString) & " ")
        End While
        sdr.Close()
    End Sub

    ''' <summary>
    ''' Runs after every page load and is also called by hand after a tag edit. Anchor handlers are
    ''' removed before being added so a repeat call does not attach a second handler to anchors that
    ''' already have one.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim elem As HtmlElement
        For Each elem In WebBrowser1.Document.GetElementsByTagName("A")
            RemoveHandler elem.Click, New HtmlElementEventHandler(AddressOf HtmlLink_Click)
        Next
        For Each elem In WebBrowser1.Document.GetElementsByTagName("A")
            AddHandler elem.Click, New HtmlElementEventHandler(AddressOf HtmlLink_Click)
        Next
        For Each elem In WebBrowser1.Document.GetElementsByTagName("INPUT")
            AddHandler elem.Click, New HtmlElementEventHandler(AddressOf HtmlLink_Click)
        Next
        ' Every new page shows its images at the chosen icon size.
        Func_SetIconSize(conf.IconSize)
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked element's id prefix: FILE_ opens the file, TAG_ searches by that
    ''' tag, COL_ sorts by that column, EDIT_ toggles and saves a tag editor, and CHKALL or CHK_
    ''' update the selection count.
    ''' </summary>
    Private Sub HtmlLink_Click(sender As Object, e As EventArgs)
        If CType(sender, HtmlElement).Id.StartsWith("FILE_") Then
            Dim fullname = ExScalar("SELECT FullName FROM File WHERE FileID = '" & CType(sender, HtmlElement).Id.Replace("FILE_", "").Replace("'", "''") & "'")
            Process.Start(fullname.ToString, 1)
        End If
        If CType(sender, HtmlElement).Id.StartsWith("TAG_") Then
            FormMode(eFormMode.SearchTagName)
            ' The search uses the anchor's visible text, not the id suffix, so it works for ids
            ' carrying a TagID, a file id or a tag value.
            Dim tag = CType(sender, HtmlElement).InnerText
            cmbForm.Text = tag
            Renew(tag)
        End If
        If CType(sender, HtmlElement).Id.StartsWith("COL_") Then
            Func_Sort(CType(sender, HtmlElement).Id.Replace("COL_", ""))
        End If
        If CType(sender, HtmlElement).Id.StartsWith("EDIT_") Then
            Dim fileid As String = CType(sender, HtmlElement).Id.Replace("EDIT_", "")
            Dim t As HtmlElement = WebBrowser1.Document.GetElementById("TAGFORM_" & fileid)
            '--------------------------------------------------------- Toggle Display
            If t.Style = "DISPLAY: none" Then
                t.Style = "DISPLAY: block"
            Else
                t.Style = "DISPLAY: none"
                ' The new tag text is drawn into the page and written to the database in this
                ' order, then handlers are rebound because the freshly inserted anchors have none.
                WebBrowser1.Document.GetElementById("TAGS_" & fileid).InnerHtml = TagLinkFromString(fileid, t.GetAttribute("VALUE"))
                '--------------------------------------------------------- Update Tag
                Tagging(fileid, t.GetAttribute("VALUE"), TaggingMode.Overwrite)
                '--------------------------------------------------------- Update Com
                WebBrowser1_DocumentCompleted(Nothing, Nothing)
            End If
        End If

        If CType(sender, HtmlElement).Id = "CHKALL" Then
            ' The attribute comes back as a string and is converted to a Boolean for the test.
            If CType(sender, HtmlElement).GetAttribute("CHECKED") Then
                Func_SelectAll(SelectMode.All)
            Else
                Func_SelectAll(SelectMode.None)
            End If
            '------------------------------------------------------ Count Checked CheckBox
            Func_CountCheckedBox()
            '------------------------------------------------------ Renew SatusBar Text
            StatusBarText()
        End If

        If CType(sender, HtmlElement).Id.StartsWith("CHK_") Then
            '------------------------------------------------------ Count Checked CheckBox
            Func_CountCheckedBox()
            '------------------------------------------------------ Renew SatusBar Text
            StatusBarText()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds tag anchors from the editor text without a database read. Each anchor id carries
    ''' the file id; the TAG_ click path only reads the visible text.
    ''' </summary>
    Private Function TagLinkFromString(fileid As String, tag As String) As String
        Dim sb As New StringBuilder
        For Each s As String In tag.Split(" ")
            sb.Append("<a href=""JavaScript:void(0)"" class=""Tag"" id=""TAG_" & System.Net.WebUtility.HtmlEncode(fileid) & """>" & System.Net.WebUtility.HtmlEncode(s.Trim) & "</a> ")
        Next
        Return sb.ToString
    End Function

    Enum TaggingMode
        Insert
        Overwrite
    End Enum
    ''' <summary>
    ''' Insert adds to the file's existing tags; Overwrite first deletes all of them, so an empty
    ''' tag string in Overwrite leaves the file with no tags. No check is made for a value the file
    ''' already has.
    ''' </summary>
    Private Sub Tagging(fileid As String, tag As String, mode As TaggingMode)
        '--------------------------------------------------------- DELETE
        Select Case mode
            Case TaggingMode.Insert
            Case TaggingMode.Overwrite
                ExNonQuery("DELETE FROM Tag WHERE FileID = '" & fileid.Replace("'", "''") & "'")
        End Select
        For Each s As String In tag.Split(" ")
            If String.IsNullOrEmpty(s) Then Continue For
            ExNonQuery("INSERT INTO Tag (FileID, Value) VALUES ('" & fileid.Replace("'", "''") & "', '" & s.Replace("'", "''") & "')")
        Next
    End Sub

    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        ' sbtnForm.Tag holds the eFormMode set by FormMode; the two search modes render, the two
        ' tag modes apply the text as tags to the checked rows.
        If sbtnForm.Tag = eFormMode.SearchFileName Or _
           sbtnForm.Tag = eFormMode.SearchTagName Then
            Renew(cmbForm.Text)
        Else
            MulTagging(cmbForm.Text)
        End If
    End Sub

    Private Sub mnuFileExportCsv_Click(sender As Object, e As EventArgs) Handles mnuFileExportCsv.Click
        Func_ExportCsv()
    End Sub

    Private Sub mnuFileExportSql_Click(sender As Object, e As EventArgs) Handles mnuFileExportSql.Click
        Func_ExportSql()
    End Sub

    Private Sub mnuFileDel_Click(sender As Object, e As EventArgs) Handles mnuFileDel.Click
        Func_Del()
    End Sub

    Private Sub mnuFileExit_Click(sender As Object, e As EventArgs) Handles mnuFileExit.Click
        End
    End Sub

    Private Sub mnuEditSelectAll_Click(sender As Object, e As EventArgs) Handles mnuEditSelectAll.Click
        Func_SelectAll(SelectMode.All)
        StatusBarText()
    End Sub

    Private Sub mnuEditSelectInvert_Click(sender As Object, e As EventArgs) Handles mnuEditSelectInvert.Click
        Func_SelectAll(SelectMode.Invert)
        StatusBarText()
    End Sub

    Private Sub mnuViewFullPath_Click(sender As Object, e As EventArgs) Handles mnuViewFullPath.Click
        ' The menu check is flipped by hand and the page re-rendered, since the file name column
        ' is chosen inside Files.
        Func_FullPath(Not mnuViewFullPath.Checked)
        Renew(cmbForm.Text)
    End Sub

    ''' <summary>
    ''' The values are pixel widths that Func_SetIconSize writes straight into each image's WIDTH
    ''' attribute.
    ''' </summary>
    Enum IconSize
        x32 = 32
        x64 = 64
        x128 = 128
        x256 = 256
    End Enum
    Private Sub mnuViewIconSize32_Click(sender As Object, e As EventArgs) Handles mnuViewIconSize32.Click
        Func_SetIconSize(IconSize.x32)
    End Sub

    Private Sub mnuViewIconSize64_Click(sender As Object, e As EventArgs) Handles mnuViewIconSize64.Click
        Func_SetIconSize(IconSize.x64)
    End Sub

    Private Sub mnuViewIconSize128_Click(sender As Object, e As EventArgs) Handles mnuViewIconSize128.Click
        Func_SetIconSize(IconSize.x128)
    End Sub

    Private Sub mnuViewIconSize256_Click(sender As Object, e As EventArgs) Handles mnuViewIconSize256.Click
        Func_SetIconSize(IconSize.x256)
    End Sub

    Private Sub mnuViewUnitAuto_Click(sender As Object, e As EventArgs) Handles mnuViewUnitAuto.Click
        Func_SetUnitMode(UnitMode.Auto)
    End Sub

    Private Sub mnuViewUnitByte_Click(sender As Object, e As EventArgs) Handles mnuViewUnitByte.Click
        Func_SetUnitMode(UnitMode.Byte_)
    End Sub

    Private Sub mnuViewUnitKilo_Click(sender As Object, e As EventArgs) Handles mnuViewUnitKilo.Click
        Func_SetUnitMode(UnitMode.Kilo)
    End Sub

    Private Sub mnuViewUnitMega_Click(sender As Object, e As EventArgs) Handles mnuViewUnitMega.Click
        Func_SetUnitMode(UnitMode.Mega)
    End Sub

    Private Sub mnuViewUnitGiga_Click(sender As Object, e As EventArgs) Handles mnuViewUnitGiga.Click
        Func_SetUnitMode(UnitMode.Giga)
    End Sub

    Private Sub mnuViewByName_Click(sender As Object, e As EventArgs) Handles mnuViewByName.Click
        Func_Sort("FullName")
    End Sub

    Private Sub mnuViewBySize_Click(sender As Object, e As EventArgs) Handles mnuViewBySize.Click
        Func_Sort("Length")
    End Sub

    Private Sub mnuViewByType_Click(sender As Object, e As EventArgs) Handles mnuViewByType.Click
        Func_Sort("Type")
    End Sub

    Private Sub mnuViewByModifiedTime_Click(sender As Object, e As EventArgs) Handles mnuViewByModifiedTime.Click
        Func_Sort("LastWriteTime")
    End Sub

    Private Sub mnuViewByMD5_Click(sender As Object, e As EventArgs) Handles mnuViewByMD5.Click
        Func_Sort("MD5")
    End Sub

    Private Sub mnuHashShareComDownload_Click(sender As Object, e As EventArgs) Handles mnuHashShareComDownload.Click
        MsgBox("チョト待テクダサイーイ")
    End Sub

    Private Sub mnuHashShareComUpload_Click(sender As Object, e As EventArgs) Handles mnuHashShareComUpload.Click
        MsgBox("チョト待テクダサイーイ")

    End Sub

    Private Sub mnuHelpAbout_Click(sender As Object, e As EventArgs) Handles mnuHelpAbout.Click
        Form2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Enter in the search box runs the same render as the refresh button.
    ''' </summary>
    Private Sub cmbTag_KeyDown(sender As Object, e As KeyEventArgs) Handles cmbForm.KeyDown
        If e.KeyCode = Keys.Enter Then
            Renew(cmbForm.Text)
        End If
    End Sub

    Private Sub sbtnForm_ButtonClick(sender As Object, e As EventArgs) Handles sbtnForm.ButtonClick
    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        Func_Del()
    End Sub

    Private Sub btnRenew_Click(sender As Object, e As EventArgs) Handles btnRenew.Click
        Renew(cmbForm.Text)
    End Sub

    ''' <summary>
    ''' Keeps sbtnForm.Tag, the mode label and the submit button's icon and caption in step; Files
    ''' compares against the label text set here for file name mode.
    ''' </summary>
    Private Sub FormMode(mode As eFormMode)
        sbtnForm.Tag = mode
        Select Case mode
            Case eFormMode.SearchFileName
                sbtnForm.Text = "ファイル名"
                btnSubmit.Image = My.Resources._16x16x32_search
                btnSubmit.Text = "検索"
            Case eFormMode.SearchTagName
                sbtnForm.Text = "タグ名"
                btnSubmit.Image = My.Resources._16x16x32_search
                btnSubmit.Text = "検索"
            Case eFormMode.TagInsert
                sbtnForm.Text = "追加"
                btnSubmit.Image = My.Resources._16x16x32_bookmark
                btnSubmit.Text = "設定"
            Case eFormMode.TagOverwrite
                sbtnForm.Text = "上書き"
                btnSubmit.Image = My.Resources._16x16x32_bookmark
                btnSubmit.Text = "設定"
        End Select
    End Sub

    Private Sub mnuFormSearchName_Click(sender As Object, e As EventArgs) Handles mnuFormSearchName.Click
        FormMode(eFormMode.SearchFileName)
    End Sub

    Private Sub mnuFormSearchTag_Click(sender As Object, e As EventArgs) Handles mnuFormSearchTag.Click
        FormMode(eFormMode.SearchTagName)
    End Sub

    Private Sub mnuFormTagInsert_Click(sender As Object, e As EventArgs) Handles mnuFormTagAdd.Click
        FormMode(eFormMode.TagInsert)
    End Sub

    Private Sub mnuFormTagWrite_Click(sender As Object, e As EventArgs) Handles mnuFormTagWrite.Click
        FormMode(eFormMode.TagOverwrite)
    End Sub

    ''' <summary>
    ''' Applies one tag string to every checked row, by Insert or Overwrite according to the current
    ''' mode, then re-renders, which also clears the selection. _selected_num must be current, since
    ''' it sets the progress maximum.
    ''' </summary>
    Private Sub MulTagging(tag As String)
        _done_num = 0
        Form3.Text = "タグ付け中..."
        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = _selected_num
        ' The progress window is shown by the first Timer2 tick, not here, so a run shorter than
        ' one second never shows it.
        Timer2.Interval = 1000
        Timer2.Enabled = True
        For Each elem As HtmlElement In Me.WebBrowser1.Document.GetElementsByTagName("INPUT")
            '--------------------------------------------------------- Skip ALL
            If elem.GetAttribute("ID") = "CHKALL" Then
            Else
                '--------------------------------------------------------- Assign Mode
                If elem.GetAttribute("TYPE").ToUpper = "CHECKBOX" Then
                    ' The attribute string converts to a Boolean; only checked boxes are tagged
                    ' and counted.
                    If elem.GetAttribute("CHECKED") Then
                        If sbtnForm.Tag = eFormMode.TagInsert Then
                            Tagging(elem.GetAttribute("ID").Replace("CHK_", ""), tag, TaggingMode.Insert)
                        Else
                            Tagging(elem.GetAttribute("ID").Replace("CHK_", ""), tag, TaggingMode.Overwrite)
                        End If
                        _done_num = _done_num + 1
                        _processing_value = tag
                    End If
                End If
                ' Yields so the timer can tick and the progress window can repaint during a long
                ' run.
                Application.DoEvents()
            End If
        Next
        Timer2.Enabled = False
        Form3.Hide()
        Renew(cmbForm.Text)
    End Sub

    ''' <summary>
    ''' _done_num must not exceed the bar's Maximum, which holds as long as _selected_num matched
    ''' the checked boxes when MulTagging began.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Form3.Show()
        Form3.Label1.Text = _done_num & "/" & _selected_num & " " & _processing_value
        Form3.ProgressBar1.Value = _done_num
    End Sub

    ''' <summary>
    ''' Draws a tag cloud straight into the browser without the templates, so the search history and
    ''' status bar are left as they were.
    ''' </summary>
    Private Sub btnTagCloud_Click(sender As Object, e As EventArgs) Handles btnTagCloud.Click
        Dim sb As New StringBuilder
        ' The first row of counts sorted descending is the highest count for any single tag value;
        ' with an empty Tag table no rows are read below, so it is never divided by.
        Dim maxCnt = ExScalar("SELECT COUNT(TagID) as Cnt FROM Tag GROUP BY Value ORDER BY Cnt DESC")
        sb.Append("<html><body>")
        Dim sdr As SQLiteDataReader = ExReader("SELECT *, COUNT(*) AS Cnt FROM Tag GROUP BY Value ORDER BY Value")
        While sdr.Read
            ' Font size scales linearly from 8 pt. Example: with a top count of 10, a tag used 5
            ' times gets 64*5/10 + 8 = 40 pt, and the top tag gets 72 pt.
            Dim val = (64 * sdr("Cnt")) / maxCnt
            sb.Append("<span class=""TagCloud"" style=""font-size:" & val + 8 & "pt""><a href=""JavaScript:void(0)"" class=""Tag"" id=""TAG_" & System.Net.WebUtility.HtmlEncode(sdr("Value").ToString) & """>" & System.Net.WebUtility.HtmlEncode(sdr("Value").ToString) & "</a></span>&nbsp" & vbCrLf)
        End While
        sdr.Close()
        WebBrowser1.DocumentText = sb.ToString
    End Sub

    ''' <summary>
    ''' Screen x of the mouse and box width when the drag on the separator began.
    ''' </summary>
    Private sx As Integer
    Private sw As Integer
    Private sb As Boolean

    Private Sub sepForm_MouseDown(sender As Object, e As MouseEventArgs) Handles sepForm.MouseDown
        If MouseButtons = Windows.Forms.MouseButtons.Left Then

            sx = MousePosition.X
            sw = cmbForm.Width

            ' Timer1 polls the mouse instead of using move events, so the drag keeps working when
            ' the pointer leaves the separator.
            Timer1.Enabled = True

        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            ' New width is the start width plus horizontal travel. Example: width 200, pressed at
            ' x 500, now at x 530 gives 230.
            cmbForm.Width = sw + MousePosition.X - sx
        Else
            Timer1.Enabled = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub sepForm_MouseEnter(sender As Object, e As EventArgs) Handles sepForm.MouseEnter
        Me.Cursor = Cursors.SizeWE
    End Sub

    Private Sub sepForm_MouseLeave(sender As Object, e As EventArgs) Handles sepForm.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        cmbForm.Text = ""
    End Sub

    Private Sub Func_FullPath(b As Boolean)
        mnuViewFullPath.Checked = b
    End Sub

    Private Sub mnuToolsSameMD5_Click(sender As Object, e As EventArgs) Handles mnuToolsSameMD5.Click
        Renew(":samemd5")
    End Sub

    Private Sub mnuViewThumbnails_Click(sender As Object, e As EventArgs) Handles mnuViewThumbnails.Click
        Func_ItemView("Thumbnails")
    End Sub

    Private Sub mnuViewDetails_Click(sender As Object, e As EventArgs) Handles mnuViewDetails.Click
        Func_ItemView("Details")
    End Sub

    ''' <summary>
    ''' mode is used inside the template file names, so "Details" loads header_Details.tpl,
    ''' item_Details.tpl and footer_Details.tpl; a value outside the two cases still loads files by
    ''' that name but leaves the menu checks unchanged.
    ''' </summary>
    Private Sub Func_ItemView(mode As String)
        Select Case mode
            Case "Thumbnails"
                mnuViewThumbnails.Checked = True
                mnuViewDetails.Checked = False
            Case "Details"
                mnuViewThumbnails.Checked = False
                mnuViewDetails.Checked = True
        End Select
        ' The templates are read from the startup folder, whatever the working directory is.
        _tmpl_header = File.ReadAllText(Application.StartupPath & "\tmpl\header_" & mode & ".tpl", Encoding.GetEncoding("UTF-8"))
        _tmpl_item = File.ReadAllText(Application.StartupPath & "\tmpl\item_" & mode & ".tpl", Encoding.GetEncoding("UTF-8"))
        _tmpl_footer = File.ReadAllText(Application.StartupPath & "\tmpl\footer_" & mode & ".tpl", Encoding.GetEncoding("UTF-8"))
        Renew(cmbForm.Text)
    End Sub

    ''' <summary>
    ''' Serializable so LoadConf and SaveConf can round-trip it with SoapFormatter; Sort and Order
    ''' are written into the search SQL and Arrow into the sorted column's header.
    ''' </summary>
    <Serializable()> _
    Public Class clsConf
        Public Top As Integer
        Public Left As Integer
        Public Width As Integer
        Public Height As Integer

        Public IconCacheDir As String

        Public FormWidth As Integer

        Public Sort = "FullName"
        Public Order = "ASC"
        Public Arrow As String = "▲"

        Public UnitMode As UnitMode
        Public IconSize As IconSize
    End Class

    Public conf As New clsConf

    ''' <summary>
    ''' Order always flips after any given values are applied, so clicking one column twice goes
    ''' ASC, DESC, ASC, and switching column also flips. Passing "ASC" as order therefore ends as
    ''' DESC.
    ''' </summary>
    Private Sub Func_Sort(Optional sort As String = Nothing, _
                          Optional order As String = Nothing)
        If Not String.IsNullOrEmpty(sort) Then
            conf.Sort = sort
        End If
        If Not String.IsNullOrEmpty(order) Then
            conf.Order = order
        End If
        If conf.Order = "ASC" Then
            conf.Order = "DESC"
            conf.Arrow = "▼"
        Else
            conf.Order = "ASC"
            conf.Arrow = "▲"
        End If

        ' All arrows are cleared first so only the sorted column shows one; a Sort value outside
        ' these five cases leaves every arrow empty.
        _name_arrow = ""
        _lastwritetime_arrow = ""
        _type_arrow = ""
        _length_arrow = ""
        _md5_arrow = ""


        Select Case conf.Sort
            Case "FullName"
                _name_arrow = conf.Arrow
            Case "LastWriteTime"
                _lastwritetime_arrow = conf.Arrow
            Case "Type"
                _type_arrow = conf.Arrow
            Case "Length"
                _length_arrow = conf.Arrow
            Case "MD5"
                _md5_arrow = conf.Arrow
        End Select
        mnuViewByName.Checked = ("FullName" = conf.Sort)
        mnuViewByModifiedTime.Checked = ("LastWriteTime" = conf.Sort)
        mnuViewByType.Checked = ("Type" = conf.Sort)
        mnuViewBySize.Checked = ("Length" = conf.Sort)
        mnuViewByMD5.Checked = ("MD5" = conf.Sort)

        Renew(cmbForm.Text)

    End Sub

    '###############################################################################################
    '###  DataBase Function
    '###############################################################################################
    Private Function ExConnection(ByVal conStr As String) _
        As SQLiteConnection
        ' Returns the connection unopened; ExOpen is the helper that opens it.
        Return New SQLiteConnection(conStr)
    End Function

    Private Function ExOpen(ByVal conStr As String) _
        As SQLiteConnection
        Dim con As New SQLiteConnection(conStr)
        con.Open()
        Return con
    End Function

    Private Function ExNonQuery(ByVal sql As String, _
                                Optional logging As Boolean = False) As Integer
        ' Every helper builds its command on the shared con field, so it must already be open.
        Dim cmd As SQLiteCommand = con.CreateCommand()

        cmd.CommandText = sql
        If logging Then
            SqlLogging(cmd.CommandText)
        End If

        Return cmd.ExecuteNonQuery()
    End Function

    Private Function ExReader(ByVal sql As String, _
                              Optional logging As Boolean = False) _
        As SQLiteDataReader

        Dim cmd As SQLiteCommand = con.CreateCommand()

        cmd.CommandText = sql

        If logging Then
            SqlLogging(cmd.CommandText)
        End If

        ' The caller owns the returned reader and must close it.
        Return cmd.ExecuteReader()
    End Function

    Private Function ExReaderRead(ByVal sql As String, _
                                  Optional logging As Boolean = False) _
        As SQLiteDataReader

        Dim cmd As SQLiteCommand = con.CreateCommand()

        cmd.CommandText = sql

        If logging Then
            SqlLogging(cmd.CommandText)
        End If

        ' The reader comes back already on its first row; the result of Read is not passed on, so
        ' a caller gets the reader whether or not a row exists.
        Dim dr As SQLiteDataReader = cmd.ExecuteReader()
        dr.Read()
        Return dr

    End Function

    Private Function ExScalar(ByVal sql As String, _
                              Optional logging As Boolean = False) As Object

        Dim cmd As SQLiteCommand = con.CreateCommand()

        cmd.CommandText = sql

        If logging Then
            SqlLogging(cmd.CommandText)
        End If

        ' Returns the first column of the first row, or Nothing when the query yields no rows.
        Return cmd.ExecuteScalar()
    End Function

    Private Sub Logging(t As String, Optional cr As Boolean = False)
    End Sub

    Private Sub SqlLogging(text As String)
    End Sub

    '###############################################################################################
    '###  Browsing Function
    '###############################################################################################
    Public IsDeleting As Boolean

    ''' <summary>
    ''' Deletes each checked row's File record and its Tag records after a confirmation, showing
    ''' progress in Form3, then re-renders. The count shown and the progress maximum come from
    ''' _selected_num.
    ''' </summary>
    Public Sub Func_Del()
        If MsgBox(_selected_num & " 個のエントリを削除しますか?", MsgBoxStyle.Exclamation Or _
                                                                 MsgBoxStyle.YesNo, _
                                                                 "エントリの削除の確認") = MsgBoxResult.No Then
            Exit Sub
        End If
        Form3.Text = "エントリの削除中..."
        Form3.ProgressBar1.Minimum = 0
        Form3.ProgressBar1.Maximum = _selected_num
        Form3.Show()
        Dim num As Integer
        IsDeleting = True
        For Each elem As HtmlElement In Me.WebBrowser1.Document.GetElementsByTagName("INPUT")
            If IsDeleting = False Then Exit For
            '--------------------------------------------------------- Skip ALL
            If elem.GetAttribute("ID") = "CHKALL" Then
                '--------------------------------------------------------- Assign Mode
            ElseIf elem.GetAttribute("TYPE").ToUpper = "CHECKBOX" Then
                If elem.GetAttribute("CHECKED") Then
                    num = num + 1
                    Form3.Label1.Text = num & "/" & _selected_num & _
                                                        " 個のエントリを削除中..."
                    Form3.ProgressBar1.Value = num
                    Dim fileid As String = elem.GetAttribute("ID").Replace("CHK_", "")
                    ' The File row and the file's Tag rows are removed together so no tag is left
                    ' pointing at a missing FileID.
                    ExNonQuery("DELETE FROM File WHERE FileID = '" & fileid.Replace("'", "''") & "'")
                    ExNonQuery("DELETE FROM Tag WHERE FileID = '" & fileid.Replace("'", "''") & "'")
                    Application.DoEvents()
                End If
            End If
        Next
        IsDeleting = False
        Form3.Hide()
        Renew(cmbForm.Text)
    End Sub

    Enum SelectMode
        All
        None
        Invert
    End Enum
    ''' <summary>
    ''' Sets checkboxes other than CHKALL and then recounts, so callers get a current _selected_num
    ''' without a separate count.
    ''' </summary>
    Private Sub Func_SelectAll(mode As SelectMode)
        For Each elem As HtmlElement In Me.WebBrowser1.Document.GetElementsByTagName("INPUT")
            '--------------------------------------------------------- Skip ALL
            If elem.GetAttribute("ID").ToUpper = "CHKALL" Then
                '--------------------------------------------------------- Assign Mode
            ElseIf elem.GetAttribute("TYPE").ToUpper = "CHECKBOX" Then
                Select Case mode
                    Case SelectMode.All
                        ' A non-empty value checks the box; an empty value unchecks it.
                        elem.SetAttribute("CHECKED", "TRUE")
                    Case SelectMode.None
                        elem.SetAttribute("CHECKED", "")
                    Case SelectMode.Invert
                        If elem.GetAttribute("CHECKED") Then
                            elem.SetAttribute("CHECKED", "")
                        Else
                            elem.SetAttribute("CHECKED", "TRUE")
                        End If
                End Select

            End If
        Next
        '------------------------------------------------------ Count Checked CheckBox
        Func_CountCheckedBox()
    End Sub

    ''' <summary>
    ''' Recounts from the page because checkboxes are toggled by the user in the browser and no
    ''' state is kept on the form side.
    ''' </summary>
    Private Sub Func_CountCheckedBox()
        _selected_num = 0
        For Each elem As HtmlElement In Me.WebBrowser1.Document.GetElementsByTagName("INPUT")
            '--------------------------------------------------------- Skip ALL
            If elem.GetAttribute("ID") = "CHKALL" Then
                '--------------------------------------------------------- Assign Mode
            ElseIf elem.GetAttribute("TYPE").ToUpper = "CHECKBOX" Then
                If elem.GetAttribute("CHECKED") Then
                    _selected_num = _selected_num + 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resizes every image already on the page and records the size in conf, so DocumentCompleted
    ''' can reapply it after the next render.
    ''' </summary>
    Private Sub Func_SetIconSize(mode As IconSize)
        For Each elem As HtmlElement In Me.WebBrowser1.Document.GetElementsByTagName("IMG")
            elem.SetAttribute("WIDTH", CInt(mode))
        Next
        WebBrowser1.Update()
        conf.IconSize = mode
        mnuViewIconSize32.Checked = (IconSize.x32 = mode)
        mnuViewIconSize64.Checked = (IconSize.x64 = mode)
        mnuViewIconSize128.Checked = (IconSize.x128 = mode)
        mnuViewIconSize256.Checked = (IconSize.x256 = mode)
    End Sub


    Enum UnitMode
        Auto
        Byte_
        Kilo
        Mega
        Giga
        Tera
    End Enum
    ''' <summary>
    ''' Only stores the mode and updates menu checks; the page keeps its old units until the next
    ''' Renew.
    ''' </summary>
    Private Sub Func_SetUnitMode(mode As UnitMode)
        conf.UnitMode = mode
        mnuViewUnitAuto.Checked = (mode = UnitMode.Auto)
        mnuViewUnitByte.Checked = (mode = UnitMode.Byte_)
        mnuViewUnitKilo.Checked = (mode = UnitMode.Kilo)
        mnuViewUnitMega.Checked = (mode = UnitMode.Mega)
        mnuViewUnitGiga.Checked = (mode = UnitMode.Giga)
    End Sub
    ''' <summary>
    ''' Divides by powers of 1024. In Auto each threshold is strictly greater, so exactly 1024 shows
    ''' as "1,024 B" and 1536 shows as "2 KB" because kilobytes are rounded up. Example: 5,000,000
    ''' gives 4.77 MB. A zero value has no digits under "#,#", giving " B".
    ''' </summary>
    Private Function Func_Unit(value As Double, mode As UnitMode) As String
        Select Case mode
            Case UnitMode.Byte_
                Return value.ToString("#,# B")
            Case UnitMode.Kilo
                Return Math.Ceiling(value / 1024).ToString("#,# KB")
            Case UnitMode.Mega
                Return (value / 1048576).ToString("#,#.## MB")
            Case UnitMode.Giga
                Return (value / 1073741824).ToString("#,#.## GB")
            Case UnitMode.Tera
                Return (value / 1099511627776).ToString("#,#.## TB")
            Case Else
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
    ''' Writes every File row and then every Tag row into one file, with no header and with 8 and 4
    ''' quoted fields per line; double quotes are doubled only in the text columns.
    ''' </summary>
    Public Sub Func_ExportCsv()
        SaveFileDialog1.FileName = DateTime.Now.ToString("yyyyMMddHHmmss")
        SaveFileDialog1.Filter = "CSV(カンマ区切り)|*.csv|テキスト ファイル|*.txt|すべてのファイル|*.*"
        SaveFileDialog1.Title = "CSVで保存(ファイル部分)"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sb As New StringBuilder
            Dim sdr As SQLiteDataReader = ExReader("SELECT * FROM File ORDER BY FileID")
            While sdr.Read
                sb.Append( _
                       """" & sdr("FileID").ToString & """,""" & _
                              sdr("Length").ToString & """,""" & _
                              sdr("ObjectID").ToString & """,""" & _
                              sdr("MD5").ToString & """,""" & _
                              sdr("LastWriteTime").ToString & """,""" & _
                              sdr("FullName").ToString.Replace("""", """""") & """,""" & _
                              sdr("Type").ToString.Replace("""", """""") & """,""" & _
                              sdr("Descri").ToString.Replace("""", """""") & """" & vbCrLf)
            End While
            sdr.Close()

            sdr = ExReader("SELECT * FROM Tag ORDER BY TagID")
            While sdr.Read
                sb.Append( _
                   """" & sdr("TagID").ToString & """,""" & _
                          sdr("FileID").ToString & """,""" & _
                          sdr("Key").ToString & """,""" & _
                          sdr("Value").ToString.Replace("""", """""") & """" & vbCrLf)
            End While
            sdr.Close()

            Using sw As New StreamWriter(SaveFileDialog1.FileName, _
                             False, _
                             Encoding.GetEncoding("UTF-8"))
                sw.Write(sb.ToString)
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Writes every File and Tag row as an INSERT statement with each value in single quotes,
    ''' doubling single quotes in the text columns, so the output can be replayed into tables of the
    ''' same shape.
    ''' </summary>
    Public Sub Func_ExportSql()
        SaveFileDialog1.FileName = DateTime.Now.ToString("yyyyMMddHHmmss")
        SaveFileDialog1.Filter = "SQL|*.sql|テキスト ファイル|*.txt|すべてのファイル|*.*"
        SaveFileDialog1.Title = "CSVで保存(タグ部分)"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sb As New StringBuilder
            Dim sdr As SQLiteDataReader = ExReader("SELECT * FROM File ORDER BY FileID")
            While sdr.Read
                sb.Append( _
                    "INSERT INTO File (FileID, " & _
                                     "Length, " & _
                                     "ObjectID, " & _
                                     "MD5, " & _
                                     "LastWriteTime, " & _
                                     "FullName, " & _
                                     "Type, " & _
                                     "Descri) " & _
                              "VALUES ('" & sdr("FileID").ToString & "', '" & _
                              sdr("Length").ToString & "', '" & _
                              sdr("ObjectID").ToString & "', '" & _
                              sdr("MD5").ToString & "', '" & _
                              sdr("LastWriteTime").ToString & "', '" & _
                              sdr("FullName").ToString.Replace("'", "''") & "', '" & _
                              sdr("Type").ToString.Replace("'", "''") & "', '" & _
                              sdr("Descri").ToString.Replace("'", "''") & "');" & vbCrLf)
            End While
            sdr.Close()

            sdr = ExReader("SELECT * FROM Tag ORDER BY TagID")
            While sdr.Read
                sb.Append( _
                    "INSERT INTO Tag (TagID, " & _
                                     "FileID, " & _
                                     "Key, " & _
                                     "Value) " & _
                              "VALUES ('" & sdr("TagID").ToString & "', '" & _
                              sdr("FileID").ToString & "', '" & _
                              sdr("Key").ToString & "', '" & _
                              sdr("Value").ToString.Replace("'", "''") & "');" & vbCrLf)
            End While
            sdr.Close()


            Using sw As New StreamWriter(SaveFileDialog1.FileName, _
                                         False, _
                                         Encoding.GetEncoding("UTF-8"))
                sw.Write(sb.ToString)
            End Using
        End If
    End Sub

    Private Sub Func_DbOptimize()
        ' VACUUM rebuilds the database file and REINDEX rebuilds its indexes; both go in one
        ' command text.
        ExNonQuery("VACUUM;REINDEX;")
    End Sub


    Private Declare Ansi Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
                                                                   ByVal dwFileAttributes As Integer, _
                                                                   ByRef psfi As browsex.SHGetFileInfo.SHFILEINFO, _
                                                                   ByVal cbFileInfo As Integer, _
                                                                   ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' Packs the fields of a Windows device I/O control code: device type from bit 16, access at
    ''' bit 14, function from bit 2, method in bits 0 and 1. Example: device 1, function 1, method
    ''' 0, access 0 gives 65536 + 4 = 65540.
    ''' </summary>
    Private Function CTL_CODE(ByVal DeviceType As Long, _
                               ByVal Func As Long, _
                               ByVal Method As Long, _
                               ByVal Access As Long) As Long
        Return DeviceType * 65536 Or Access * 16384 Or Func * 4 Or Method

    End Function

    Const FILE_DEVICE_FILE_SYSTEM = &H9
    Const METHOD_BUFFERED = 0
    Const FILE_ANY_ACCESS = 0

    Private Function FSCTL_GET_OBJECT_ID() As Long
        Return CTL_CODE(FILE_DEVICE_FILE_SYSTEM, 39, METHOD_BUFFERED, FILE_ANY_ACCESS)
    End Function

    ''' <summary>
    ''' For device 9 and function 48 this is &amp;H900C0; function 39 above gives 589980
    ''' (&amp;H9009C).
    ''' </summary>
    Private Function FSCTL_CREATE_OR_GET_OBJECT_ID() As Long
        Return CTL_CODE(FILE_DEVICE_FILE_SYSTEM, 48, METHOD_BUFFERED, FILE_ANY_ACCESS)
    End Function

    ''' <summary>
    ''' Reads the NTFS object ID of a file and returns its 16 bytes as hex. Hex writes no leading
    ''' zero, so bytes 0A and FF give "AFF" and results can differ in length.
    ''' </summary>
    Public Function GetObjectID(_f As String) As String
        Dim outBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(64)
        ' Access 0 opens a handle for the control call only, without read or write rights; sharing
        ' read and write lets other programs keep the file open.
        Dim SFH As SafeFileHandle = Win32.CreateFile(_f, _
                                                     0, _
                                                     Win32.EFileShare.FILE_SHARE_READ Or _
                                                     Win32.EFileShare.FILE_SHARE_WRITE, _
                                                     Nothing, _
                                                     Win32.ECreationDisposition.OPEN_EXISTING, _
                                                     Win32.EFileAttributes.FILE_ATTRIBUTE_NORMAL, _
                                                     Nothing)
        Dim bytesReturned As Integer
        ' The create-or-get code is used, which makes Windows assign an object ID when the file
        ' has none, rather than failing as the get-only code does.
        Dim ret = Win32.DeviceIoControl(SFH, FSCTL_CREATE_OR_GET_OBJECT_ID(), _
                              Nothing, 0, _
                              outBuf, 64, bytesReturned, Nothing)
        ' The error code is taken straight after the call, before Close and the marshalling calls
        ' could change it.
        Dim lastError As Integer = Marshal.GetLastWin32Error()
        SFH.Close()
        Dim sb As New StringBuilder
        For idx As Integer = 0 To 15
            sb.Append(Hex(Marshal.ReadByte(outBuf, idx)))
        Next
        ' The buffer is freed before the failure check, so a thrown error does not leave the
        ' unmanaged block allocated.
        Marshal.FreeHGlobal(outBuf)
        If Not ret Then Throw New System.ComponentModel.Win32Exception(lastError)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Any failure to read or deserialize conf.xml falls back to defaults; in that case the window
    ''' keeps its designer bounds. The icon cache folder is set after the Try, so a saved value is
    ''' always replaced by the startup folder's cache.
    ''' </summary>
    Public Sub LoadConf()
        Dim sf As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter

        Try
            Using fs As New FileStream(_conf_file, _
                                       FileMode.Open, _
                                       FileAccess.Read, _
                                       FileShare.ReadWrite)
                conf = DirectCast(sf.Deserialize(fs), clsConf)
            End Using
            Me.Top = conf.Top
            Me.Left = conf.Left
            Me.Width = conf.Width
            Me.Height = conf.Height
        Catch ex As Exception
            '-- Set Default Value -------------------------------------------------------------------
            conf.FormWidth = 200
            conf.UnitMode = UnitMode.Auto
            conf.IconSize = IconSize.x32
            conf.Sort = "FullName"
            conf.Order = "ASC"

        End Try
        cmbForm.Width = conf.FormWidth
        conf.IconCacheDir = Application.StartupPath & "\cache\"

        ' Only the unit menus are synced here; the icon size is applied in Form1_Load and the sort
        ' is used by the first render.
        Func_SetUnitMode(conf.UnitMode)

    End Sub

    ''' <summary>
    ''' Copies the window bounds and search box width into conf and writes it. FileMode.Create
    ''' truncates an existing file, and any error is discarded so closing the form is never stopped.
    ''' </summary>
    Public Sub SaveConf()
        Dim sf As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter

        conf.Top = Me.Top
        conf.Left = Me.Left
        conf.Width = Me.Width
        conf.Height = Me.Height

        conf.FormWidth = cmbForm.Width

        Try
            Using fs As New FileStream(_conf_file, _
                                       FileMode.Create, _
                                       FileAccess.Write, _
                                       FileShare.ReadWrite)
                sf.Serialize(fs, conf)
            End Using
        Catch ex As Exception
        End Try

    End Sub

End Class
