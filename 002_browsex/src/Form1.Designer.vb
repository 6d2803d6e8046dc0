<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportCsv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSql = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSelectInvert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewFullPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewThumbnails = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewDetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewArrangeIcons = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewByName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBySize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewByType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewByModifiedTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewIconSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewIconSize32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewIconSize64 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewIconSize128 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewIconSize256 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewUnits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewUnitAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewUnitByte = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewUnitKilo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewUnitMega = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewUnitGiga = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHashShareCom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHashShareComDownload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHashShareComUpload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSameMD5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slblDetail = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slblLength = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slblLocation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmbForm = New System.Windows.Forms.ToolStripComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnRenew = New System.Windows.Forms.ToolStripButton()
        Me.btnTagCloud = New System.Windows.Forms.ToolStripButton()
        Me.btnDel = New System.Windows.Forms.ToolStripButton()
        Me.sbtnForm = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuFormSearchName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormSearchTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFormTagAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormTagWrite = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnClear = New System.Windows.Forms.ToolStripButton()
        Me.btnSubmit = New System.Windows.Forms.ToolStripButton()
        Me.sepForm = New System.Windows.Forms.ToolStripSeparator()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ｍnuViewIcon64 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ｍnuViewIcon128 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ｍnuViewIcon256 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ｍnuViewIcon32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewByMD5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExport, Me.ToolStripSeparator6, Me.mnuFileDel, Me.mnuFileRename, Me.ToolStripSeparator5, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(66, 20)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFileExport
        '
        Me.mnuFileExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExportCsv, Me.mnuFileExportSql})
        Me.mnuFileExport.Name = "mnuFileExport"
        Me.mnuFileExport.Size = New System.Drawing.Size(145, 22)
        Me.mnuFileExport.Text = "エクスポート(&E)"
        '
        'mnuFileExportCsv
        '
        Me.mnuFileExportCsv.Name = "mnuFileExportCsv"
        Me.mnuFileExportCsv.Size = New System.Drawing.Size(93, 22)
        Me.mnuFileExportCsv.Text = "CSV"
        '
        'mnuFileExportSql
        '
        Me.mnuFileExportSql.Name = "mnuFileExportSql"
        Me.mnuFileExportSql.Size = New System.Drawing.Size(93, 22)
        Me.mnuFileExportSql.Text = "SQL"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(142, 6)
        '
        'mnuFileDel
        '
        Me.mnuFileDel.Name = "mnuFileDel"
        Me.mnuFileDel.Size = New System.Drawing.Size(145, 22)
        Me.mnuFileDel.Text = "削除(&D)"
        '
        'mnuFileRename
        '
        Me.mnuFileRename.Name = "mnuFileRename"
        Me.mnuFileRename.Size = New System.Drawing.Size(145, 22)
        Me.mnuFileRename.Text = "名前の変更(&M)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(142, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(145, 22)
        Me.mnuFileExit.Text = "終了(&X)"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditSelectAll, Me.mnuEditSelectInvert})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(56, 20)
        Me.mnuEdit.Text = "編集(&E)"
        '
        'mnuEditSelectAll
        '
        Me.mnuEditSelectAll.Name = "mnuEditSelectAll"
        Me.mnuEditSelectAll.Size = New System.Drawing.Size(156, 22)
        Me.mnuEditSelectAll.Text = "すべて選択(&A)"
        '
        'mnuEditSelectInvert
        '
        Me.mnuEditSelectInvert.Name = "mnuEditSelectInvert"
        Me.mnuEditSelectInvert.Size = New System.Drawing.Size(156, 22)
        Me.mnuEditSelectInvert.Text = "選択の切り替え(&I)"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewFullPath, Me.ToolStripSeparator4, Me.mnuViewThumbnails, Me.mnuViewDetails, Me.ToolStripSeparator7, Me.mnuViewArrangeIcons, Me.ToolStripSeparator8, Me.mnuViewIconSize, Me.mnuViewUnits})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(57, 20)
        Me.mnuView.Text = "表示(&V)"
        '
        'mnuViewFullPath
        '
        Me.mnuViewFullPath.Name = "mnuViewFullPath"
        Me.mnuViewFullPath.Size = New System.Drawing.Size(211, 22)
        Me.mnuViewFullPath.Text = "ファイル名をフルパスで表示(&F)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(208, 6)
        '
        'mnuViewThumbnails
        '
        Me.mnuViewThumbnails.Name = "mnuViewThumbnails"
        Me.mnuViewThumbnails.Size = New System.Drawing.Size(211, 22)
        Me.mnuViewThumbnails.Text = "縮小表示(&H)"
        '
        'mnuViewDetails
        '
        Me.mnuViewDetails.Name = "mnuViewDetails"
        Me.mnuViewDetails.Size = New System.Drawing.Size(211, 22)
        Me.mnuViewDetails.Text = "詳細(&D)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(208, 6)
        '
        'mnuViewArrangeIcons
        '
        Me.mnuViewArrangeIcons.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewByName, Me.mnuViewBySize, Me.mnuViewByType, Me.mnuViewByModifiedTime, Me.mnuViewByMD5})
        Me.mnuViewArrangeIcons.Name = "mnuViewArrangeIcons"
        Me.mnuViewArrangeIcons.Size = New System.Drawing.Size(211, 22)
        Me.mnuViewArrangeIcons.Text = "アイコンの整列(&I)"
        '
        'mnuViewByName
        '
        Me.mnuViewByName.Name = "mnuViewByName"
        Me.mnuViewByName.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewByName.Text = "名前(&N)"
        '
        'mnuViewBySize
        '
        Me.mnuViewBySize.Name = "mnuViewBySize"
        Me.mnuViewBySize.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewBySize.Text = "サイズ(&S)"
        '
        'mnuViewByType
        '
        Me.mnuViewByType.Name = "mnuViewByType"
        Me.mnuViewByType.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewByType.Text = "種類(&T)"
        '
        'mnuViewByModifiedTime
        '
        Me.mnuViewByModifiedTime.Name = "mnuViewByModifiedTime"
        Me.mnuViewByModifiedTime.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewByModifiedTime.Text = "更新日時(&M)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(208, 6)
        '
        'mnuViewIconSize
        '
        Me.mnuViewIconSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewIconSize32, Me.mnuViewIconSize64, Me.mnuViewIconSize128, Me.mnuViewIconSize256})
        Me.mnuViewIconSize.Name = "mnuViewIconSize"
        Me.mnuViewIconSize.Size = New System.Drawing.Size(211, 22)
        Me.mnuViewIconSize.Text = "アイコンのサイズ(&S)"
        '
        'mnuViewIconSize32
        '
        Me.mnuViewIconSize32.Name = "mnuViewIconSize32"
        Me.mnuViewIconSize32.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewIconSize32.Text = "32x32"
        '
        'mnuViewIconSize64
        '
        Me.mnuViewIconSize64.Name = "mnuViewIconSize64"
        Me.mnuViewIconSize64.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewIconSize64.Text = "64x64"
        '
        'mnuViewIconSize128
        '
        Me.mnuViewIconSize128.Name = "mnuViewIconSize128"
        Me.mnuViewIconSize128.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewIconSize128.Text = "128x128"
        '
        'mnuViewIconSize256
        '
        Me.mnuViewIconSize256.Name = "mnuViewIconSize256"
        Me.mnuViewIconSize256.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewIconSize256.Text = "256x256"
        '
        'mnuViewUnits
        '
        Me.mnuViewUnits.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewUnitAuto, Me.mnuViewUnitByte, Me.mnuViewUnitKilo, Me.mnuViewUnitMega, Me.mnuViewUnitGiga})
        Me.mnuViewUnits.Name = "mnuViewUnits"
        Me.mnuViewUnits.Size = New System.Drawing.Size(211, 22)
        Me.mnuViewUnits.Text = "ファイルサイズの単位(&U)"
        '
        'mnuViewUnitAuto
        '
        Me.mnuViewUnitAuto.Name = "mnuViewUnitAuto"
        Me.mnuViewUnitAuto.Size = New System.Drawing.Size(97, 22)
        Me.mnuViewUnitAuto.Text = "自動"
        '
        'mnuViewUnitByte
        '
        Me.mnuViewUnitByte.Name = "mnuViewUnitByte"
        Me.mnuViewUnitByte.Size = New System.Drawing.Size(97, 22)
        Me.mnuViewUnitByte.Text = "バイト"
        '
        'mnuViewUnitKilo
        '
        Me.mnuViewUnitKilo.Name = "mnuViewUnitKilo"
        Me.mnuViewUnitKilo.Size = New System.Drawing.Size(97, 22)
        Me.mnuViewUnitKilo.Text = "KB"
        '
        'mnuViewUnitMega
        '
        Me.mnuViewUnitMega.Name = "mnuViewUnitMega"
        Me.mnuViewUnitMega.Size = New System.Drawing.Size(97, 22)
        Me.mnuViewUnitMega.Text = "MB"
        '
        'mnuViewUnitGiga
        '
        Me.mnuViewUnitGiga.Name = "mnuViewUnitGiga"
        Me.mnuViewUnitGiga.Size = New System.Drawing.Size(97, 22)
        Me.mnuViewUnitGiga.Text = "GB"
        '
        'mnuHashShareCom
        '
        Me.mnuHashShareCom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHashShareComDownload, Me.mnuHashShareComUpload})
        Me.mnuHashShareCom.Name = "mnuHashShareCom"
        Me.mnuHashShareCom.Size = New System.Drawing.Size(95, 20)
        Me.mnuHashShareCom.Text = "HashShare.com"
        '
        'mnuHashShareComDownload
        '
        Me.mnuHashShareComDownload.Name = "mnuHashShareComDownload"
        Me.mnuHashShareComDownload.Size = New System.Drawing.Size(141, 22)
        Me.mnuHashShareComDownload.Text = "ダウンロード(&D)"
        '
        'mnuHashShareComUpload
        '
        Me.mnuHashShareComUpload.Name = "mnuHashShareComUpload"
        Me.mnuHashShareComUpload.Size = New System.Drawing.Size(141, 22)
        Me.mnuHashShareComUpload.Text = "アップロード(&U)"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsSameMD5})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(61, 20)
        Me.mnuTools.Text = "ツール(&T)"
        '
        'mnuToolsSameMD5
        '
        Me.mnuToolsSameMD5.Name = "mnuToolsSameMD5"
        Me.mnuToolsSameMD5.Size = New System.Drawing.Size(185, 22)
        Me.mnuToolsSameMD5.Text = "同一MD5ファイルの表示"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(62, 20)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(155, 22)
        Me.mnuHelpAbout.Text = "バージョン情報(&A)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus1, Me.lblStatus2, Me.lblStatus3})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 351)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(632, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus1
        '
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(56, 17)
        Me.lblStatus1.Text = "lblStatus1"
        '
        'lblStatus2
        '
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(0, 17)
        '
        'lblStatus3
        '
        Me.lblStatus3.Name = "lblStatus3"
        Me.lblStatus3.Size = New System.Drawing.Size(0, 17)
        '
        'slblDetail
        '
        Me.slblDetail.Name = "slblDetail"
        Me.slblDetail.Size = New System.Drawing.Size(363, 17)
        Me.slblDetail.Spring = True
        Me.slblDetail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'slblLength
        '
        Me.slblLength.AutoSize = False
        Me.slblLength.Name = "slblLength"
        Me.slblLength.Size = New System.Drawing.Size(74, 17)
        '
        'slblLocation
        '
        Me.slblLocation.AutoSize = False
        Me.slblLocation.Name = "slblLocation"
        Me.slblLocation.Size = New System.Drawing.Size(180, 17)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'cmbForm
        '
        Me.cmbForm.AutoSize = False
        Me.cmbForm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbForm.Name = "cmbForm"
        Me.cmbForm.Size = New System.Drawing.Size(200, 20)
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 49)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(632, 302)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.WebBrowser1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(624, 277)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(624, 277)
        Me.WebBrowser1.TabIndex = 3
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(624, 277)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuHashShareCom, Me.mnuTools, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(632, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRenew, Me.btnTagCloud, Me.ToolStripSeparator1, Me.btnDel, Me.ToolStripSeparator2, Me.sbtnForm, Me.cmbForm, Me.btnClear, Me.btnSubmit, Me.sepForm})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(632, 25)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnRenew
        '
        Me.btnRenew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRenew.Image = CType(resources.GetObject("btnRenew.Image"), System.Drawing.Image)
        Me.btnRenew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRenew.Name = "btnRenew"
        Me.btnRenew.Size = New System.Drawing.Size(23, 22)
        Me.btnRenew.Text = "更新"
        '
        'btnTagCloud
        '
        Me.btnTagCloud.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTagCloud.Image = My.Resources.Resources._16x16x32_cloud
        Me.btnTagCloud.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTagCloud.Name = "btnTagCloud"
        Me.btnTagCloud.Size = New System.Drawing.Size(23, 22)
        Me.btnTagCloud.Text = "タグ クラウド"
        '
        'btnDel
        '
        Me.btnDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDel.Image = My.Resources.Resources.delete
        Me.btnDel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(23, 22)
        Me.btnDel.Text = "削除"
        '
        'sbtnForm
        '
        Me.sbtnForm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sbtnForm.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormSearchName, Me.mnuFormSearchTag, Me.ToolStripSeparator3, Me.mnuFormTagAdd, Me.mnuFormTagWrite})
        Me.sbtnForm.Image = CType(resources.GetObject("sbtnForm.Image"), System.Drawing.Image)
        Me.sbtnForm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.sbtnForm.Name = "sbtnForm"
        Me.sbtnForm.Size = New System.Drawing.Size(67, 22)
        Me.sbtnForm.Text = "ファイル名"
        '
        'mnuFormSearchName
        '
        Me.mnuFormSearchName.Name = "mnuFormSearchName"
        Me.mnuFormSearchName.Size = New System.Drawing.Size(144, 22)
        Me.mnuFormSearchName.Text = "検索 ファイル名"
        '
        'mnuFormSearchTag
        '
        Me.mnuFormSearchTag.Name = "mnuFormSearchTag"
        Me.mnuFormSearchTag.Size = New System.Drawing.Size(144, 22)
        Me.mnuFormSearchTag.Text = "検索 タグ名"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(141, 6)
        '
        'mnuFormTagAdd
        '
        Me.mnuFormTagAdd.Name = "mnuFormTagAdd"
        Me.mnuFormTagAdd.Size = New System.Drawing.Size(144, 22)
        Me.mnuFormTagAdd.Text = "タグ 追加"
        '
        'mnuFormTagWrite
        '
        Me.mnuFormTagWrite.Name = "mnuFormTagWrite"
        Me.mnuFormTagWrite.Size = New System.Drawing.Size(144, 22)
        Me.mnuFormTagWrite.Text = "タグ 上書き"
        '
        'btnClear
        '
        Me.btnClear.AutoSize = False
        Me.btnClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnClear.Image = My.Resources.Resources._10x10x32_clear
        Me.btnClear.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(16, 16)
        Me.btnClear.Text = "フォームのクリア"
        '
        'btnSubmit
        '
        Me.btnSubmit.Image = CType(resources.GetObject("btnSubmit.Image"), System.Drawing.Image)
        Me.btnSubmit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(49, 22)
        Me.btnSubmit.Text = "検索"
        '
        'sepForm
        '
        Me.sepForm.Name = "sepForm"
        Me.sepForm.Size = New System.Drawing.Size(6, 25)
        '
        'Timer1
        '
        Me.Timer1.Interval = 20
        '
        'Timer2
        '
        '
        'ｍnuViewIcon64
        '
        Me.ｍnuViewIcon64.Name = "ｍnuViewIcon64"
        Me.ｍnuViewIcon64.Size = New System.Drawing.Size(152, 22)
        Me.ｍnuViewIcon64.Text = "64x64"
        '
        'ｍnuViewIcon128
        '
        Me.ｍnuViewIcon128.Name = "ｍnuViewIcon128"
        Me.ｍnuViewIcon128.Size = New System.Drawing.Size(152, 22)
        Me.ｍnuViewIcon128.Text = "128x128"
        '
        'ｍnuViewIcon256
        '
        Me.ｍnuViewIcon256.Name = "ｍnuViewIcon256"
        Me.ｍnuViewIcon256.Size = New System.Drawing.Size(152, 22)
        Me.ｍnuViewIcon256.Text = "256x256"
        '
        'ｍnuViewIcon32
        '
        Me.ｍnuViewIcon32.Name = "ｍnuViewIcon32"
        Me.ｍnuViewIcon32.Size = New System.Drawing.Size(152, 22)
        Me.ｍnuViewIcon32.Text = "32x32"
        '
        'mnuViewByMD5
        '
        Me.mnuViewByMD5.Name = "mnuViewByMD5"
        Me.mnuViewByMD5.Size = New System.Drawing.Size(152, 22)
        Me.mnuViewByMD5.Text = "MD5"
        '
        'Form1
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 373)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "browsex"
        Me.StatusStrip1.ResumeLayout(false)
        Me.StatusStrip1.PerformLayout
        Me.TabControl1.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.MenuStrip1.ResumeLayout(false)
        Me.MenuStrip1.PerformLayout
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents slblDetail As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slblLength As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmbForm As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnSubmit As System.Windows.Forms.ToolStripButton
    Friend WithEvents slblLocation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHashShareCom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHashShareComDownload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHashShareComUpload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sbtnForm As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRenew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFormSearchName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormSearchTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormTagAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormTagWrite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnTagCloud As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFileExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuFileExportCsv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportSql As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sepForm As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuViewUnits As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewUnitAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewUnitByte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewUnitKilo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewUnitMega As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewUnitGiga As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblStatus1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSelectInvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblStatus2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsSameMD5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFullPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewThumbnails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewArrangeIcons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewByName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewBySize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewByType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewByModifiedTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewIconSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ｍnuViewIcon64 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ｍnuViewIcon128 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ｍnuViewIcon256 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ｍnuViewIcon32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewIconSize32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewIconSize64 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewIconSize128 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewIconSize256 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewByMD5 As System.Windows.Forms.ToolStripMenuItem

End Class
