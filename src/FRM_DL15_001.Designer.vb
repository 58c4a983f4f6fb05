<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DL15_001
    Inherits MiteRio.FRM_COM01_001

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_DL15_001))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblHaitYmd = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHaitYmdTo = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.txtHaitYmdFr = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.chkPreview = New MiteRio.Ctl_ColorCheck()
        Me.pnlHakkoKbn = New System.Windows.Forms.Panel()
        Me.rdoHakkoAll = New MiteRio.Ctl_ColorRadio()
        Me.rdoHakkoYet = New MiteRio.Ctl_ColorRadio()
        Me.rdoHakkoAlready = New MiteRio.Ctl_ColorRadio()
        Me.lblHakkoKbn = New System.Windows.Forms.Label()
        Me.btnSyosai = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.XlsxReport1 = New AdvanceSoftware.VBReport8.CellReport(Me.components)
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.lblNoUsed02 = New System.Windows.Forms.Label()
        Me.lblDataCnt = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnAllChoose = New System.Windows.Forms.Button()
        Me.btnAllCancel = New System.Windows.Forms.Button()
        Me.spdBody = New FarPoint.Win.Spread.FpSpread()
        Me.spdBody_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDenYmdTo = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.txtDenYmdFr = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.pnlFoot.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.txtHaitYmdTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHaitYmdFr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHakkoKbn.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.spdBody, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdBody_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDenYmdTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDenYmdFr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnF5
        '
        Me.btnF5.Text = ""
        '
        'btnF6
        '
        Me.btnF6.Text = ""
        '
        'btnF7
        '
        Me.btnF7.Text = ""
        '
        'btnF11
        '
        Me.btnF11.Text = ""
        '
        'btnF8
        '
        Me.btnF8.Text = ""
        '
        'btnF10
        '
        Me.btnF10.Text = "発行"
        '
        'btnF9
        '
        Me.btnF9.Text = ""
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Text = "出荷検品リスト"
        '
        'pnl1
        '
        Me.pnl1.Controls.Add(Me.spdBody)
        Me.pnl1.Controls.Add(Me.Panel2)
        Me.pnl1.Controls.Add(Me.Panel1)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Location = New System.Drawing.Point(0, 34)
        Me.pnl1.Size = New System.Drawing.Size(792, 490)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtDenYmdTo)
        Me.Panel1.Controls.Add(Me.txtDenYmdFr)
        Me.Panel1.Controls.Add(Me.lblHaitYmd)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtHaitYmdTo)
        Me.Panel1.Controls.Add(Me.txtHaitYmdFr)
        Me.Panel1.Controls.Add(Me.chkPreview)
        Me.Panel1.Controls.Add(Me.pnlHakkoKbn)
        Me.Panel1.Controls.Add(Me.lblHakkoKbn)
        Me.Panel1.Controls.Add(Me.btnSyosai)
        Me.Panel1.Controls.Add(Me.btnSearch)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(788, 104)
        Me.Panel1.TabIndex = 0
        '
        'lblHaitYmd
        '
        Me.lblHaitYmd.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHaitYmd.ForeColor = System.Drawing.Color.Black
        Me.lblHaitYmd.Location = New System.Drawing.Point(25, 46)
        Me.lblHaitYmd.Name = "lblHaitYmd"
        Me.lblHaitYmd.Size = New System.Drawing.Size(70, 19)
        Me.lblHaitYmd.TabIndex = 40
        Me.lblHaitYmd.Text = "出庫日"
        Me.lblHaitYmd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(193, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(21, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "～"
        '
        'txtHaitYmdTo
        '
        Me.txtHaitYmdTo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHaitYmdTo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtHaitYmdTo.FlatStyle = CType(1, GrapeCity.Win.Editors.FlatStyleEx)
        Me.txtHaitYmdTo.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtHaitYmdTo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHaitYmdTo.Location = New System.Drawing.Point(217, 46)
        Me.txtHaitYmdTo.Name = "txtHaitYmdTo"
        Me.txtHaitYmdTo.orgInvalidValueAction = CType(2, GrapeCity.Win.Editors.ValueProcessOption)
        Me.txtHaitYmdTo.orgMaxValue = "9999/12/31"
        Me.txtHaitYmdTo.orgMinValue = "0001/01/01"
        Me.txtHaitYmdTo.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtHaitYmdTo.Size = New System.Drawing.Size(95, 19)
        Me.txtHaitYmdTo.Spin.AllowSpin = False
        Me.txtHaitYmdTo.TabIndex = 2
        Me.txtHaitYmdTo.Value = New Date(2010, 7, 5, 16, 45, 59, 0)
        '
        'txtHaitYmdFr
        '
        Me.txtHaitYmdFr.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHaitYmdFr.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtHaitYmdFr.FlatStyle = CType(1, GrapeCity.Win.Editors.FlatStyleEx)
        Me.txtHaitYmdFr.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtHaitYmdFr.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHaitYmdFr.Location = New System.Drawing.Point(96, 46)
        Me.txtHaitYmdFr.Name = "txtHaitYmdFr"
        Me.txtHaitYmdFr.orgInvalidValueAction = CType(2, GrapeCity.Win.Editors.ValueProcessOption)
        Me.txtHaitYmdFr.orgMaxValue = "9999/12/31"
        Me.txtHaitYmdFr.orgMinValue = "0001/01/01"
        Me.txtHaitYmdFr.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtHaitYmdFr.Size = New System.Drawing.Size(95, 19)
        Me.txtHaitYmdFr.Spin.AllowSpin = False
        Me.txtHaitYmdFr.TabIndex = 1
        Me.txtHaitYmdFr.Value = New Date(2010, 7, 5, 16, 45, 59, 0)
        '
        'chkPreview
        '
        Me.chkPreview.AutoSize = True
        Me.chkPreview.Location = New System.Drawing.Point(40, 68)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(152, 17)
        Me.chkPreview.TabIndex = 5
        Me.chkPreview.Text = "印刷プレビューあり"
        Me.chkPreview.UseVisualStyleBackColor = True
        '
        'pnlHakkoKbn
        '
        Me.pnlHakkoKbn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHakkoKbn.Controls.Add(Me.rdoHakkoAll)
        Me.pnlHakkoKbn.Controls.Add(Me.rdoHakkoYet)
        Me.pnlHakkoKbn.Controls.Add(Me.rdoHakkoAlready)
        Me.pnlHakkoKbn.Location = New System.Drawing.Point(96, 24)
        Me.pnlHakkoKbn.Name = "pnlHakkoKbn"
        Me.pnlHakkoKbn.Size = New System.Drawing.Size(233, 20)
        Me.pnlHakkoKbn.TabIndex = 0
        '
        'rdoHakkoAll
        '
        Me.rdoHakkoAll.Location = New System.Drawing.Point(3, 0)
        Me.rdoHakkoAll.Name = "rdoHakkoAll"
        Me.rdoHakkoAll.Size = New System.Drawing.Size(53, 17)
        Me.rdoHakkoAll.TabIndex = 0
        Me.rdoHakkoAll.Text = "全て"
        Me.rdoHakkoAll.UseVisualStyleBackColor = True
        '
        'rdoHakkoYet
        '
        Me.rdoHakkoYet.Checked = True
        Me.rdoHakkoYet.Location = New System.Drawing.Point(62, 0)
        Me.rdoHakkoYet.Name = "rdoHakkoYet"
        Me.rdoHakkoYet.Size = New System.Drawing.Size(67, 17)
        Me.rdoHakkoYet.TabIndex = 1
        Me.rdoHakkoYet.TabStop = True
        Me.rdoHakkoYet.Text = "未発行"
        Me.rdoHakkoYet.UseVisualStyleBackColor = True
        '
        'rdoHakkoAlready
        '
        Me.rdoHakkoAlready.Location = New System.Drawing.Point(135, 0)
        Me.rdoHakkoAlready.Name = "rdoHakkoAlready"
        Me.rdoHakkoAlready.Size = New System.Drawing.Size(67, 17)
        Me.rdoHakkoAlready.TabIndex = 2
        Me.rdoHakkoAlready.Text = "発行済"
        Me.rdoHakkoAlready.UseVisualStyleBackColor = True
        '
        'lblHakkoKbn
        '
        Me.lblHakkoKbn.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHakkoKbn.ForeColor = System.Drawing.Color.Black
        Me.lblHakkoKbn.Location = New System.Drawing.Point(25, 25)
        Me.lblHakkoKbn.Name = "lblHakkoKbn"
        Me.lblHakkoKbn.Size = New System.Drawing.Size(70, 19)
        Me.lblHakkoKbn.TabIndex = 33
        Me.lblHakkoKbn.Text = "発行区分"
        Me.lblHakkoKbn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSyosai
        '
        Me.btnSyosai.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnSyosai.ForeColor = System.Drawing.Color.White
        Me.btnSyosai.Location = New System.Drawing.Point(677, 71)
        Me.btnSyosai.Name = "btnSyosai"
        Me.btnSyosai.Size = New System.Drawing.Size(100, 27)
        Me.btnSyosai.TabIndex = 7
        Me.btnSyosai.Text = "詳細設定(&S)"
        Me.btnSyosai.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Location = New System.Drawing.Point(571, 71)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 27)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "検索(F1)"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "出力条件"
        '
        'XlsxReport1
        '
        '
        'GcShortcut1
        '
        '
        'lblNoUsed02
        '
        Me.lblNoUsed02.AutoSize = True
        Me.lblNoUsed02.Location = New System.Drawing.Point(23, 5)
        Me.lblNoUsed02.Name = "lblNoUsed02"
        Me.lblNoUsed02.Size = New System.Drawing.Size(63, 13)
        Me.lblNoUsed02.TabIndex = 36
        Me.lblNoUsed02.Text = "伝票一覧"
        '
        'lblDataCnt
        '
        Me.lblDataCnt.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDataCnt.Location = New System.Drawing.Point(37, 20)
        Me.lblDataCnt.Name = "lblDataCnt"
        Me.lblDataCnt.Size = New System.Drawing.Size(108, 19)
        Me.lblDataCnt.TabIndex = 35
        Me.lblDataCnt.Text = "999,999,999 件"
        Me.lblDataCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblNoUsed02)
        Me.Panel2.Controls.Add(Me.lblDataCnt)
        Me.Panel2.Controls.Add(Me.btnAllChoose)
        Me.Panel2.Controls.Add(Me.btnAllCancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 104)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(788, 41)
        Me.Panel2.TabIndex = 1
        '
        'btnAllChoose
        '
        Me.btnAllChoose.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnAllChoose.ForeColor = System.Drawing.Color.White
        Me.btnAllChoose.Location = New System.Drawing.Point(571, 9)
        Me.btnAllChoose.Name = "btnAllChoose"
        Me.btnAllChoose.Size = New System.Drawing.Size(100, 27)
        Me.btnAllChoose.TabIndex = 0
        Me.btnAllChoose.Text = "全て選択(&A)"
        Me.btnAllChoose.UseVisualStyleBackColor = False
        '
        'btnAllCancel
        '
        Me.btnAllCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnAllCancel.ForeColor = System.Drawing.Color.White
        Me.btnAllCancel.Location = New System.Drawing.Point(677, 9)
        Me.btnAllCancel.Name = "btnAllCancel"
        Me.btnAllCancel.Size = New System.Drawing.Size(100, 27)
        Me.btnAllCancel.TabIndex = 1
        Me.btnAllCancel.Text = "全て解除(&C)"
        Me.btnAllCancel.UseVisualStyleBackColor = False
        '
        'spdBody
        '
        Me.spdBody.AccessibleDescription = "spdBody, Bnr, Row 0, Column 0, YYYY/MM/DD"
        Me.spdBody.BackColor = System.Drawing.Color.LightSkyBlue
        Me.spdBody.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.spdBody.Location = New System.Drawing.Point(3, 173)
        Me.spdBody.Name = "spdBody"
        Me.spdBody.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spdBody.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdBody_Sheet1})
        Me.spdBody.Size = New System.Drawing.Size(771, 252)
        Me.spdBody.TabIndex = 2
        '
        'spdBody_Sheet1
        '
        Me.spdBody_Sheet1.Reset()
        Me.spdBody_Sheet1.SheetName = "Bnr"
        Me.spdBody_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.spdBody_Sheet1.ColumnCount = 7
        Me.spdBody_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("FKCommonSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer)), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer)), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.spdBody_Sheet1.Cells.Get(0, 0).Value = "YYYY/MM/DD"
        Me.spdBody_Sheet1.Cells.Get(0, 1).Value = "YYYY/MM/DD"
        Me.spdBody_Sheet1.Cells.Get(0, 2).Value = "ZZZZZZZZZ"
        Me.spdBody_Sheet1.Cells.Get(0, 3).Value = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.spdBody_Sheet1.Cells.Get(0, 4).Value = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.spdBody_Sheet1.Cells.Get(0, 5).Value = "ＫＫＫＫＫＫＫＫＫＱ"
        Me.spdBody_Sheet1.Cells.Get(0, 6).Value = "ＫＫＫＫＱ"
        Me.spdBody_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Inherit
        Me.spdBody_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.spdBody_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Inherit
        Me.spdBody_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 0).Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "出庫日"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "売上日"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 2).Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "伝票No"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 3).Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "得意先名１"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 4).Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "納入先名１"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 5).Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "営業担当者名"
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 6).Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "入力担当者"
        Me.spdBody_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spdBody_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spdBody_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spdBody_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.ColumnHeader.Rows.Get(0).Height = 29.0!
        Me.spdBody_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spdBody_Sheet1.Columns.Get(0).Label = "出庫日"
        Me.spdBody_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(0).Width = 76.0!
        Me.spdBody_Sheet1.Columns.Get(1).Label = "売上日"
        Me.spdBody_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(1).Width = 76.0!
        Me.spdBody_Sheet1.Columns.Get(2).Label = "伝票No"
        Me.spdBody_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(2).Width = 70.0!
        Me.spdBody_Sheet1.Columns.Get(3).Label = "得意先名１"
        Me.spdBody_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(3).Width = 285.0!
        Me.spdBody_Sheet1.Columns.Get(4).Label = "納入先名１"
        Me.spdBody_Sheet1.Columns.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(4).Width = 285.0!
        Me.spdBody_Sheet1.Columns.Get(5).Label = "営業担当者名"
        Me.spdBody_Sheet1.Columns.Get(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(5).Width = 145.0!
        Me.spdBody_Sheet1.Columns.Get(6).Label = "入力担当者"
        Me.spdBody_Sheet1.Columns.Get(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdBody_Sheet1.Columns.Get(6).Width = 87.0!
        Me.spdBody_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.spdBody_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spdBody_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.spdBody_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.spdBody_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.spdBody_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.RowMode
        Me.spdBody_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.spdBody_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.RowHeader.Columns.Get(0).Width = 42.0!
        Me.spdBody_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spdBody_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spdBody_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spdBody_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spdBody_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.spdBody_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Black
        Me.spdBody_Sheet1.SheetCornerStyle.Locked = False
        Me.spdBody_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdBody_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.spdBody_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.spdBody_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(337, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 19)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "売上日"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(505, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(21, 13)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "～"
        '
        'txtDenYmdTo
        '
        Me.txtDenYmdTo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtDenYmdTo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtDenYmdTo.FlatStyle = CType(1, GrapeCity.Win.Editors.FlatStyleEx)
        Me.txtDenYmdTo.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtDenYmdTo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDenYmdTo.Location = New System.Drawing.Point(529, 47)
        Me.txtDenYmdTo.Name = "txtDenYmdTo"
        Me.txtDenYmdTo.orgInvalidValueAction = CType(2, GrapeCity.Win.Editors.ValueProcessOption)
        Me.txtDenYmdTo.orgMaxValue = "9999/12/31"
        Me.txtDenYmdTo.orgMinValue = "0001/01/01"
        Me.txtDenYmdTo.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtDenYmdTo.Size = New System.Drawing.Size(95, 19)
        Me.txtDenYmdTo.Spin.AllowSpin = False
        Me.txtDenYmdTo.TabIndex = 4
        Me.txtDenYmdTo.Value = New Date(2010, 7, 5, 16, 45, 59, 0)
        '
        'txtDenYmdFr
        '
        Me.txtDenYmdFr.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtDenYmdFr.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtDenYmdFr.FlatStyle = CType(1, GrapeCity.Win.Editors.FlatStyleEx)
        Me.txtDenYmdFr.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtDenYmdFr.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDenYmdFr.Location = New System.Drawing.Point(408, 47)
        Me.txtDenYmdFr.Name = "txtDenYmdFr"
        Me.txtDenYmdFr.orgInvalidValueAction = CType(2, GrapeCity.Win.Editors.ValueProcessOption)
        Me.txtDenYmdFr.orgMaxValue = "9999/12/31"
        Me.txtDenYmdFr.orgMinValue = "0001/01/01"
        Me.txtDenYmdFr.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtDenYmdFr.Size = New System.Drawing.Size(95, 19)
        Me.txtDenYmdFr.Spin.AllowSpin = False
        Me.txtDenYmdFr.TabIndex = 3
        Me.txtDenYmdFr.Value = New Date(2010, 7, 5, 16, 45, 59, 0)
        '
        'FRM_DL15_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_DL15_001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.txtHaitYmdTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHaitYmdFr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHakkoKbn.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.spdBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spdBody_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.spdBody_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.spdBody_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.spdBody_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.spdBody_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.spdBody_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.spdBody_Sheet1.DefaultStyle.Locked = False
        Me.spdBody_Sheet1.Protect = True
        CType(Me.spdBody_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDenYmdTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDenYmdFr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSyosai As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents XlsxReport1 As AdvanceSoftware.VBReport8.CellReport
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents pnlHakkoKbn As System.Windows.Forms.Panel
    Friend WithEvents rdoHakkoAll As Ctl_ColorRadio
    Friend WithEvents rdoHakkoYet As Ctl_ColorRadio
    Friend WithEvents rdoHakkoAlready As Ctl_ColorRadio
    Friend WithEvents lblHakkoKbn As System.Windows.Forms.Label
    Friend WithEvents lblNoUsed02 As System.Windows.Forms.Label
    Friend WithEvents lblDataCnt As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnAllChoose As System.Windows.Forms.Button
    Friend WithEvents btnAllCancel As System.Windows.Forms.Button
    Friend WithEvents spdBody As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdBody_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents chkPreview As Ctl_ColorCheck
    Friend WithEvents lblHaitYmd As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHaitYmdTo As Ctl_GcColorDate
    Friend WithEvents txtHaitYmdFr As Ctl_GcColorDate
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDenYmdTo As Ctl_GcColorDate
    Friend WithEvents txtDenYmdFr As Ctl_GcColorDate
End Class
